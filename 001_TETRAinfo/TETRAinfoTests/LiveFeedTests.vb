Imports System.Reflection
Imports TETRAinfo

Public Class LiveFeedTests

    Private Const Radios As String = "[{""type"":""radio"",""radioID"":1,""GSSI"":""1001"",""GSSIname"":""Ost"",""enaHMD"":true,""enaLIP"":false,""enaSDSRC"":true,""mode"":1,""radioName"":""MRT 1"",""colForeground"":""#FFFFFF"",""colBackground"":""#FF0000"",""active"":1}," &
        "{""type"":""radio"",""radioID"":2,""GSSI"":""1002"",""GSSIname"":""West"",""enaHMD"":false,""enaLIP"":true,""enaSDSRC"":false,""mode"":2,""radioName"":""MRT 2"",""colForeground"":""#000000"",""colBackground"":""#00FF00"",""active"":1}]"

    ''' <summary>
    ''' Points the running banner at the stand-in and waits for the upgrade. The one-minute
    ''' reconnect throttle is set back, as if the last attempt were long ago.
    ''' </summary>
    Private Shared Function Connect(Server As LiveServerProcess, Port As Integer, SSL As Boolean) As frmMiniT
        Dim F = UiThread.Banner()
        F.TCServer = "localhost" : F.TCPort = Port : F.TCSSL = SSL : F.TCUserkey = "K9"
        TETRAinfo.My.MySettings.Default.ShowGSSIname = False
        GetType(frmMiniT).GetField("TCClConnectionStart", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(F, #1/1/2000#)
        Assert.True(UiThread.WaitFor(Function() Server.HasPrinted("GET /live.json") And If(SSL, F.TCClS1 IsNot Nothing AndAlso F.TCClS1.WebSocketStarted, F.TCCl IsNot Nothing AndAlso F.TCCl.WebSocketStarted), 30))
        Assert.True(Server.HasPrinted("Cookie: UserKey=K9"))
        Return F
    End Function

    Private Shared Sub Disconnect(F As frmMiniT)
        F.TCServer = "" : F.TCPort = 0
        If F.TCCl IsNot Nothing Then F.TCCl.Disconnect()
        If F.TCClS1 IsNot Nothing Then F.TCClS1.Disconnect()
        UiThread.WaitFor(Function() False, 0.5)
    End Sub

    <Fact>
    Public Sub FeedOverTcpShowsCallsSdsAndStatusInTheRadiosColour()
        UiThread.Run(Sub()
                         Using Server As New LiveServerProcess("3040")
                             Dim F = Connect(Server, 3040, False)
                             Try
                                 Dim Shown As New List(Of String)
                                 Dim H As EventHandler = Sub() Shown.Add(F.lbl1.Text)
                                 AddHandler F.lbl1.TextChanged, H
                                 Server.Send(Radios)
                                 Assert.True(UiThread.WaitFor(Function() F.TCgeraet(2).Name = "MRT 2"))
                                 Assert.Equal(Color.Red.ToArgb, F.TCgeraet(1).BackColor.ToArgb)

                                 Server.Send("{""type"":""call"",""radioID"":2,""ID"":""c7"",""tsStart"":""2026-12-15T10:00:00Z"",""srcName"":""Florian 1"",""srcSSI"":""4711"",""srcOPTA"":"""",""destName"":""West""}")
                                 Assert.True(UiThread.WaitFor(Function() F.lbl1.Text = "Florian 1 * SPRICHT"), F.lbl1.Text)
                                 Assert.Equal(Color.Lime.ToArgb, F.pbColor.BackColor.ToArgb)

                                 ' The end of the current call, and an availability alarm, are not shown.
                                 Server.Send("{""type"":""call"",""radioID"":2,""ID"":""c7"",""tsStart"":""2026-12-15T10:00:00Z"",""tsEnd"":""2026-12-15T10:00:09Z"",""srcName"":""Ende"",""srcSSI"":""4711"",""srcOPTA"":"""",""destName"":""West""}")
                                 Server.Send("{""type"":""sds"",""radioID"":1,""ts"":""2026-12-15T10:01:00Z"",""srcName"":""Leitstelle"",""text"":""Verfügbarkeit: 1"",""ProtocolID"":195}")
                                 Server.Send("{""type"":""sds"",""radioID"":1,""ts"":""2026-12-15T10:01:00Z"",""srcName"":""Leitstelle"",""text"":""Bitte melden"",""ProtocolID"":130}")
                                 Assert.True(UiThread.WaitFor(Function() F.lbl1.Text = "Leitstelle * SDS: Bitte melden"), F.lbl1.Text)
                                 Assert.Equal(Color.Red.ToArgb, F.pbColor.BackColor.ToArgb)
                                 Server.Send("{""type"":""sds"",""radioID"":1,""ts"":""2026-12-15T10:02:00Z"",""srcName"":""Leitstelle"",""text"":""Brand"",""ProtocolID"":195}")
                                 Assert.True(UiThread.WaitFor(Function() F.lbl1.Text = "Leitstelle * Alarm: Brand"), F.lbl1.Text)
                                 Server.Send("{""type"":""status"",""radioID"":2,""ts"":""2026-12-15T10:03:00Z"",""srcName"":""Florian 1"",""statusText"":""Frei""}")
                                 Assert.True(UiThread.WaitFor(Function() F.lbl1.Text = "Florian 1 * Status: Frei"), F.lbl1.Text)
                                 Server.Send("{""type"":""status"",""radioID"":2,""ts"":""2026-12-15T10:03:00Z"",""srcName"":""Florian 1"",""statusText"":""Status 2""}")
                                 Assert.True(UiThread.WaitFor(Function() F.lbl1.Text = "Florian 1 * Status 2"), F.lbl1.Text)
                                 Assert.DoesNotContain(Shown, Function(T) T.Contains("Ende") Or T.Contains("Verfügbarkeit"))
                                 RemoveHandler F.lbl1.TextChanged, H
                             Finally
                                 Disconnect(F)
                             End Try
                         End Using
                     End Sub)
    End Sub

    <Fact>
    Public Sub FeedOverTlsShowsAStatusInTheRadiosColour()
        UiThread.Run(Sub()
                         Dim Pem As String = IO.Path.GetTempFileName()
                         Using Server As New LiveServerProcess("3041 --tls --cert " & Pem)
                             Server.TrustCertificate()
                             Dim F = Connect(Server, 3041, True)
                             Try
                                 Server.Send(Radios)
                                 Server.Send("{""type"":""status"",""radioID"":2,""ts"":""2026-12-15T10:03:00Z"",""srcName"":""MRT 2"",""statusText"":""Einsatzbereit""}")
                                 Assert.True(UiThread.WaitFor(Function() F.lbl1.Text = "MRT 2 * Status: Einsatzbereit"), F.lbl1.Text)
                                 Assert.Equal(Color.Lime.ToArgb, F.pbColor.BackColor.ToArgb)
                             Finally
                                 Disconnect(F)
                             End Try
                         End Using
                         IO.File.Delete(Pem)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PingIsAnsweredIdleLinkIsPingedAndDisconnectResetsTheRadios()
        UiThread.Run(Sub()
                         Using Server As New LiveServerProcess("3042 --ping 0")
                             Dim F = Connect(Server, 3042, False)
                             Try
                                 Server.Send(Radios)
                                 Assert.True(UiThread.WaitFor(Function() F.TCgeraet(1).Name = "MRT 1"), Server.Output)
                                 Server.Send("ping")
                                 Assert.True(UiThread.WaitFor(Function() Server.HasPrinted("pong LiveServer")), Server.Output)

                                 ' After 55 s without sending, the banner pings on its own.
                                 F.TCClSendData = Now.AddSeconds(-56)
                                 Assert.True(UiThread.WaitFor(Function() Server.HasPrinted("ping TETRAinfo"), 15), Server.Output)

                                 ' A link silent for 200 s is dropped; the banner connects anew.
                                 UiThread.WaitFor(Function() False, 1)
                                 F.TCClReceiveData = Now.AddSeconds(-201)
                                 Assert.True(UiThread.WaitFor(Function() Server.HasPrinted("disconnected"), 15), Server.Output)
                                 Connect(Server, 3042, False)
                                 Server.Send(Radios)
                                 Assert.True(UiThread.WaitFor(Function() F.TCgeraet(1).Name = "MRT 1"), Server.Output)

                                 Server.Send("close")
                                 Assert.True(UiThread.WaitFor(Function() F.TCgeraet(1).Name = "" And F.TCgeraet(2).Name = ""), Server.Output)
                                 Assert.False(F.TCCl.IsConnected)
                             Finally
                                 Disconnect(F)
                             End Try
                         End Using
                     End Sub)
    End Sub
End Class
