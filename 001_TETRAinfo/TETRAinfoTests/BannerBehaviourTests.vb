Imports TETRAinfo

Public Class BannerBehaviourTests

    <Fact>
    Public Sub StartShowsTheYearAndABlueBarOverTheBackdrop()
        UiThread.Run(Sub()
                         Dim F = UiThread.Banner()
                         Assert.Equal("TETRAcontrol® - (c) " & Now.Year & " Musterfirma AG", UiThread.StartText)
                         Assert.Equal(Color.Blue.ToArgb, UiThread.StartColor.ToArgb)
                         Dim B = TETRAinfo.My.MyProject.Forms.frmBack
                         Assert.True(B.Visible)
                         Assert.False(B.ShowInTaskbar)
                         Assert.Equal(F.Bounds, B.Bounds)
                         ' The backdrop follows the banner.
                         F.Left += 7
                         F.Width -= 9
                         Assert.Equal(F.Bounds, B.Bounds)
                     End Sub)
    End Sub

    <Fact>
    Public Sub FadesAfterTheIntervalButNotWhileConfiguringOrAt998000()
        UiThread.Run(Sub()
                         Dim F = UiThread.Banner()
                         Dim Saved As Integer = F.cfgTimerInterval
                         Dim T As New TextPlus With {.Text = "Fade"}
                         Try
                             F.cfgTimerInterval = 998000
                             F.ShowText(T)
                             F.Timer1.Interval = 50
                             Assert.False(UiThread.WaitFor(Function() Not F.Visible, 0.5))

                             ' An interval longer than the one-second fade, so ticks do not pile up.
                             F.cfgTimerInterval = 1500
                             TETRAinfo.My.MyProject.Forms.frmConfig.Show()
                             F.ShowText(T)
                             F.Timer1.Interval = 50
                             Assert.False(UiThread.WaitFor(Function() Not F.Visible, 0.5))
                             TETRAinfo.My.MyProject.Forms.frmConfig.Hide()
                             F.Timer1.Interval = 1500

                             Assert.True(UiThread.WaitFor(Function() Not F.Visible, 5))
                             Assert.False(TETRAinfo.My.MyProject.Forms.frmBack.Visible)
                             ' Once hidden, it is not faded again at each interval, which held the UI.
                             F.Timer1.Interval = 50
                             Dim Start As Date = Now
                             UiThread.WaitFor(Function() False, 0.5)
                             Assert.True(Now.Subtract(Start).TotalSeconds < 0.9, Now.Subtract(Start).ToString)

                             ' The tray menu's "Anzeigen" shows it again.
                             F.mniShow.PerformClick()
                             Assert.True(F.Visible)
                             Assert.Equal(1.0, F.Opacity)
                         Finally
                             F.cfgTimerInterval = Saved
                             F.Timer1.Interval = Saved
                         End Try
                     End Sub)
    End Sub

    Private Shared Sub Raise(F As Form, Handler As String, E As EventArgs)
        GetType(Form).GetMethod(Handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {E})
    End Sub

    <Fact>
    Public Sub HoverHoldsTheBannerAndDoubleClickTogglesTheBorder()
        UiThread.Run(Sub()
                         Dim F = UiThread.Banner()
                         F.ShowText(New TextPlus With {.Text = "Halten"})
                         Raise(F, "OnMouseEnter", EventArgs.Empty)
                         Assert.False(F.Timer1.Enabled)
                         Raise(F, "OnMouseLeave", EventArgs.Empty)
                         Assert.True(F.Timer1.Enabled)

                         Dim Before As FormBorderStyle = F.FormBorderStyle
                         Raise(F, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                         Assert.NotEqual(Before, F.FormBorderStyle)
                         Raise(F, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                         Assert.Equal(Before, F.FormBorderStyle)
                         Assert.Equal(F.Bounds, TETRAinfo.My.MyProject.Forms.frmBack.Bounds)
                     End Sub)
    End Sub

    <Fact>
    Public Sub SettingsWindowChangesTheBannerAndTheListener()
        UiThread.Run(Sub()
                         Dim F = UiThread.Banner()
                         Dim C = TETRAinfo.My.MyProject.Forms.frmConfig
                         ' Ctrl+K, as the banner receives it, and the tray menu's "Einstellungen".
                         Raise(F, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.K))
                         Assert.True(C.Visible)
                         C.Hide()
                         F.mniEinstellungen.PerformClick()
                         Assert.True(C.Visible)
                         Assert.Equal(F.UDPPort.ToString, C.txtUDPPort1.Text)

                         C.txtUDPPort2.Text = "12199"
                         C.numTimerInterval.Text = "6500"
                         C.btnBackColor.BackColor = Color.FromArgb(9, 8, 7)
                         C.txtKey2Text.Text = "Zug"
                         C.btnKey2Color.BackColor = Color.FromArgb(0, 128, 255)
                         C.btnApply.PerformClick()
                         Assert.Equal(6500, F.cfgTimerInterval)
                         ' An emptied display time is no time at all: the banner keeps one of at least 1 ms.
                         C.numTimerInterval.Text = ""
                         C.btnApply.PerformClick()
                         C.Hide()
                         Assert.True(F.cfgTimerInterval >= 1, F.cfgTimerInterval.ToString)
                         Assert.Equal(12199, TETRAinfo.My.MySettings.Default.UDPPort2)
                         Assert.Equal(Color.FromArgb(9, 8, 7).ToArgb, TETRAinfo.My.MyProject.Forms.frmBack.BackColor.ToArgb)

                         ' A datagram that is no JSON is skipped, and the second port still listens.
                         BannerTests.SendUdp(12199, "1Hallo")
                         BannerTests.SendUdp(12199, BannerTests.Msg("Lok 5", "Zug 1", "Port zwei"))
                         Assert.True(UiThread.WaitFor(Function() F.lbl1.Text.StartsWith("Lok 5 * Port zwei")), F.lbl1.Text)
                         Assert.Equal(Color.FromArgb(0, 128, 255).ToArgb, F.pbColor.BackColor.ToArgb)
                     End Sub)
    End Sub

    <Fact>
    Public Sub SettingsSurviveARestart()
        UiThread.Run(Sub()
                         Dim F = UiThread.Banner()
                         Dim S = TETRAinfo.My.MySettings.Default
                         F.Location = New Point(40, 60)
                         F.cfgForeColor = Color.FromArgb(5, 6, 7)
                         F.TCServer = "funk.local"
                         F.SettingsSave()
                         F.TCServer = ""
                         F.cfgForeColor = Color.White
                         F.Location = New Point(0, 0)

                         S.Reload()
                         F.SettingsLoad()
                         Assert.Equal(New Point(40, 60), F.Location)
                         Assert.Equal(Color.FromArgb(5, 6, 7).ToArgb, F.cfgForeColor.ToArgb)
                         Assert.Equal("funk.local", F.TCServer)
                         F.TCServer = ""
                         F.SettingsSave()
                     End Sub)
    End Sub

    <Fact>
    Public Sub FirstStartSavesTheDefaultColours()
        ' TETRAinfo.exe itself, with a home of its own: its first start upgrades and saves the settings.
        Dim Home As String = IO.Path.Combine(IO.Path.GetTempPath(), "TETRAinfoHome" & Guid.NewGuid.ToString("N"))
        Dim Start As New ProcessStartInfo("mono", """" & GetType(frmMiniT).Assembly.Location & """ none") With {.UseShellExecute = False}
        Start.EnvironmentVariables("HOME") = Home
        Start.EnvironmentVariables.Remove("XDG_DATA_HOME")
        Using Program As Process = Process.Start(Start)
            Dim Saved As String() = {}
            UiThread.WaitFor(Function()
                                 Saved = If(IO.Directory.Exists(Home), IO.Directory.GetFiles(Home, "user.config", IO.SearchOption.AllDirectories), {})
                                 Return Saved.Length > 0 AndAlso IO.File.ReadAllText(Saved(0)).Contains("Key4Color")
                             End Function, 20)
            Program.Kill()
            Dim Config As String = IO.File.ReadAllText(Saved(0))
            Assert.Contains("<value>0, 0, 224</value>", Config)
            Assert.Contains("<value>Cyan</value>", Config)
        End Using
        IO.Directory.Delete(Home, True)
    End Sub
End Class
