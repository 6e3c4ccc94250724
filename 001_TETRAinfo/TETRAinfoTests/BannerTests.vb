Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports TETRAinfo

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class BannerTests

    Friend Shared Sub SendUdp(Port As Integer, Datagram As String)
        Using U As New UdpClient()
            Dim B As Byte() = Encoding.UTF8.GetBytes(Datagram)
            U.Send(B, B.Length, "127.0.0.1", Port)
        End Using
    End Sub

    Friend Shared Function Msg(Src As String, Group As String, Text As String) As String
        Return "1{""SrcISSIname"":""" & Src & """,""GSSIname"":""" & Group & """,""Text"":""" & Text & """}"
    End Function

    <Fact>
    Public Sub UdpMessageIsShownWithTheFirstMatchingKeyColour()
        UiThread.Run(Sub()
                         Dim F = UiThread.Banner()
                         Dim S = TETRAinfo.My.MySettings.Default
                         S.ShowGSSIname = False
                         S.Key1Text = "Ost" : S.Key1Color = Color.Red
                         S.Key2Text = "Gruppe" : S.Key2Color = Color.Green
                         S.Key3Text = "" : S.Key4Text = ""
                         Dim Shown As New List(Of String)
                         AddHandler F.lbl1.TextChanged, Sub() Shown.Add(F.lbl1.Text)

                         SendUdp(F.UDPPort, Msg("Florian 1", "Gruppe Ost", "Hallo"))
                         Assert.True(UiThread.WaitFor(Function() F.lbl1.Text = "Florian 1 * Hallo"), F.lbl1.Text)
                         Assert.Equal(Color.Red.ToArgb, F.pbColor.BackColor.ToArgb)
                         Assert.True(F.Visible)
                         Assert.EndsWith(" Florian 1 * Hallo", F.notifyIcon1.Text)

                         ' GPS reports, datagrams without the leading "1" and one that is no JSON are
                         ' not shown; the message after them is, with the group name and the other
                         ' key's colour.
                         S.ShowGSSIname = True
                         SendUdp(F.UDPPort, Msg("Florian 2", "Gruppe West", "SDS: GPS: 52.1 13.4"))
                         SendUdp(F.UDPPort, Msg("Florian 3", "Gruppe West", "Zwei").Substring(1))
                         SendUdp(F.UDPPort, "1Hallo")
                         SendUdp(F.UDPPort, Msg("Florian 4", "Gruppe West", "Drei"))
                         Assert.True(UiThread.WaitFor(Function() F.lbl1.Text = "Florian 4 * Drei [Gruppe West]"), F.lbl1.Text)
                         Assert.Equal(Color.Green.ToArgb, F.pbColor.BackColor.ToArgb)
                         Assert.DoesNotContain(Shown, Function(T) T.Contains("GPS") Or T.Contains("Zwei"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub ConfigFileRoundTrip()
        UiThread.Run(Sub()
                         Dim F = UiThread.Banner()
                         Dim S = TETRAinfo.My.MySettings.Default
                         Dim File As String = Path.GetTempFileName()
                         F.cfgTimerInterval = 7000
                         F.cfgBackOpacity = 0.55
                         F.cfgBackColor = Color.FromArgb(10, 20, 30)
                         F.cfgForeColor = Color.FromArgb(200, 100, 50)
                         F.cfgForeFont = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)
                         F.UDPPort2 = 12345
                         F.TCServer = "localhost" : F.TCPort = 3030 : F.TCUserkey = "K1" : F.TCSSL = True
                         S.Key3Text = "Nord" : S.Key3Color = Color.FromArgb(1, 2, 3)
                         S.ShowGSSIname = True
                         S.IgnoreConfigFile = False

                         ' SaveConfig confirms with a message box; it is closed as a user would.
                         Dim Closer As New Timer With {.Interval = 200}
                         AddHandler Closer.Tick, Sub()
                                                     For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList
                                                         If Open.Text = "TETRAinfo" Then Open.Close()
                                                     Next
                                                 End Sub
                         Closer.Start()
                         F.SaveConfig(File)
                         Closer.Stop()

                         F.cfgTimerInterval = 1 : F.cfgBackOpacity = 1 : F.cfgBackColor = Color.White
                         F.cfgForeColor = Color.White : F.cfgForeFont = New Font(FontFamily.GenericMonospace, 8)
                         F.UDPPort2 = 0 : F.TCServer = "" : F.TCPort = 0 : F.TCUserkey = "" : F.TCSSL = False
                         S.Key3Text = "" : S.Key3Color = Color.White : S.ShowGSSIname = False

                         F.LoadConfig(File)
                         Assert.Equal(7000, F.cfgTimerInterval)
                         Assert.Equal(0.55, F.cfgBackOpacity, 3)
                         Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb, F.cfgBackColor.ToArgb)
                         Assert.Equal(Color.FromArgb(200, 100, 50).ToArgb, F.cfgForeColor.ToArgb)
                         Assert.Equal(FontFamily.GenericSansSerif.Name, F.cfgForeFont.Name)
                         Assert.Equal(14.0F, F.cfgForeFont.Size)
                         Assert.True(F.cfgForeFont.Bold)
                         Assert.Equal(12345, F.UDPPort2)
                         Assert.Equal("localhost", F.TCServer)
                         Assert.Equal(3030, F.TCPort)
                         Assert.Equal("K1", F.TCUserkey)
                         Assert.True(F.TCSSL)
                         Assert.Equal("Nord", S.Key3Text)
                         Assert.Equal(Color.FromArgb(1, 2, 3).ToArgb, S.Key3Color.ToArgb)
                         Assert.True(S.ShowGSSIname)
                         Assert.Contains("IgnoreConfigFile=0", IO.File.ReadAllText(File))
                         IO.File.Delete(File)
                         F.TCServer = "" : F.TCPort = 0 : F.TCSSL = False
                     End Sub)
    End Sub
End Class
