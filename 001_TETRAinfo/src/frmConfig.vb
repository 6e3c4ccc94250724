''' <summary>
''' The settings window. It shows the banner's values, writes them back with "Übernehmen", and
''' saves or loads the config file.
''' </summary>
Public Class frmConfig
    Private ForeFont As Font

    Private Sub frmConfig_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then ShowValues()
    End Sub

    Public Sub ShowValues()
        With frmMiniT
            numTimerInterval.Value = .cfgTimerInterval
            txtBackOpacity.Text = CInt(.cfgBackOpacity * 100).ToString
            btnBackColor.BackColor = .cfgBackColor
            btnForeColor.BackColor = .cfgForeColor
            ForeFont = .cfgForeFont
            btnForeFont.Text = ForeFont.Name & " " & ForeFont.SizeInPoints.ToString
            txtUDPPort1.Text = .UDPPort.ToString
            txtUDPPort2.Text = .UDPPort2.ToString
            txtTCServer.Text = .TCServer
            txtTCPort.Text = .TCPort.ToString
            txtTCUserKey.Text = .TCUserkey
            chkTCSSL.Checked = .TCSSL
        End With
        txtKey1Text.Text = My.Settings.Key1Text
        txtKey2Text.Text = My.Settings.Key2Text
        txtKey3Text.Text = My.Settings.Key3Text
        txtKey4Text.Text = My.Settings.Key4Text
        btnKey1Color.BackColor = My.Settings.Key1Color
        btnKey2Color.BackColor = My.Settings.Key2Color
        btnKey3Color.BackColor = My.Settings.Key3Color
        btnKey4Color.BackColor = My.Settings.Key4Color
        chkShowGSSIname.Checked = My.Settings.ShowGSSIname
        chkIgnoreConfigFile.Checked = My.Settings.IgnoreConfigFile
    End Sub

    Private Sub btnColor_Click(sender As Object, e As EventArgs) Handles btnBackColor.Click, btnForeColor.Click, btnKey1Color.Click, btnKey2Color.Click, btnKey3Color.Click, btnKey4Color.Click
        Using D As New ColorDialog
            D.Color = sender.BackColor
            If D.ShowDialog(Me) = DialogResult.OK Then sender.BackColor = D.Color
        End Using
    End Sub

    Private Sub btnForeFont_Click(sender As Object, e As EventArgs) Handles btnForeFont.Click
        Using D As New FontDialog
            D.Font = ForeFont
            If D.ShowDialog(Me) = DialogResult.OK Then
                ForeFont = D.Font
                btnForeFont.Text = ForeFont.Name & " " & ForeFont.SizeInPoints.ToString
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Writes the values into the banner and My.Settings, reopens the UDP listeners, drops a live
    ''' feed whose server changed so that it connects anew, and shows the banner in its new look.
    ''' </summary>
    Public Sub ApplyValues()
        With frmMiniT
            .cfgTimerInterval = numTimerInterval.Value
            .cfgBackOpacity = Val(txtBackOpacity.Text) / 100
            .cfgBackColor = btnBackColor.BackColor
            .cfgForeColor = btnForeColor.BackColor
            .cfgForeFont = ForeFont
            .UDPPort = Val(txtUDPPort1.Text)
            .UDPPort2 = Val(txtUDPPort2.Text)
            If .TCServer <> txtTCServer.Text Or .TCPort <> Val(txtTCPort.Text) Or .TCSSL <> chkTCSSL.Checked Then
                If .TCCl IsNot Nothing Then .TCCl.Disconnect()
                If .TCClS1 IsNot Nothing Then .TCClS1.Disconnect()
            End If
            .TCServer = txtTCServer.Text
            .TCPort = Val(txtTCPort.Text)
            .TCUserkey = txtTCUserKey.Text
            .TCSSL = chkTCSSL.Checked

            My.Settings.Key1Text = txtKey1Text.Text
            My.Settings.Key2Text = txtKey2Text.Text
            My.Settings.Key3Text = txtKey3Text.Text
            My.Settings.Key4Text = txtKey4Text.Text
            My.Settings.Key1Color = btnKey1Color.BackColor
            My.Settings.Key2Color = btnKey2Color.BackColor
            My.Settings.Key3Color = btnKey3Color.BackColor
            My.Settings.Key4Color = btnKey4Color.BackColor
            My.Settings.ShowGSSIname = chkShowGSSIname.Checked
            My.Settings.IgnoreConfigFile = chkIgnoreConfigFile.Checked

            .UDPstart(.UDPPort)
            .UDPstart2(.UDPPort2)
            .SettingsSave()

            frmBack.BackColor = .cfgBackColor
            Dim T As New TextPlus
            T.Text = .lbl1.Text
            T.pbColor = .pbColor.BackColor
            .ShowText(T)
        End With
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ApplyValues()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ApplyValues()
        frmMiniT.SaveConfig("")
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        frmMiniT.LoadConfig("")
        ShowValues()
    End Sub
End Class
