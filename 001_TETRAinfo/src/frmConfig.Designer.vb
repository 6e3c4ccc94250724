<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblnumTimerInterval = New System.Windows.Forms.Label()
        Me.numTimerInterval = New System.Windows.Forms.NumericUpDown()
        Me.lbltxtBackOpacity = New System.Windows.Forms.Label()
        Me.txtBackOpacity = New System.Windows.Forms.TextBox()
        Me.lblbtnBackColor = New System.Windows.Forms.Label()
        Me.btnBackColor = New System.Windows.Forms.Button()
        Me.lblbtnForeColor = New System.Windows.Forms.Label()
        Me.btnForeColor = New System.Windows.Forms.Button()
        Me.lblbtnForeFont = New System.Windows.Forms.Label()
        Me.btnForeFont = New System.Windows.Forms.Button()
        Me.lbltxtUDPPort1 = New System.Windows.Forms.Label()
        Me.txtUDPPort1 = New System.Windows.Forms.TextBox()
        Me.lbltxtUDPPort2 = New System.Windows.Forms.Label()
        Me.txtUDPPort2 = New System.Windows.Forms.TextBox()
        Me.lbltxtTCServer = New System.Windows.Forms.Label()
        Me.txtTCServer = New System.Windows.Forms.TextBox()
        Me.lbltxtTCPort = New System.Windows.Forms.Label()
        Me.txtTCPort = New System.Windows.Forms.TextBox()
        Me.lbltxtTCUserKey = New System.Windows.Forms.Label()
        Me.txtTCUserKey = New System.Windows.Forms.TextBox()
        Me.chkTCSSL = New System.Windows.Forms.CheckBox()
        Me.lblKey1 = New System.Windows.Forms.Label()
        Me.txtKey1Text = New System.Windows.Forms.TextBox()
        Me.btnKey1Color = New System.Windows.Forms.Button()
        Me.lblKey2 = New System.Windows.Forms.Label()
        Me.txtKey2Text = New System.Windows.Forms.TextBox()
        Me.btnKey2Color = New System.Windows.Forms.Button()
        Me.lblKey3 = New System.Windows.Forms.Label()
        Me.txtKey3Text = New System.Windows.Forms.TextBox()
        Me.btnKey3Color = New System.Windows.Forms.Button()
        Me.lblKey4 = New System.Windows.Forms.Label()
        Me.txtKey4Text = New System.Windows.Forms.TextBox()
        Me.btnKey4Color = New System.Windows.Forms.Button()
        Me.chkShowGSSIname = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreConfigFile = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        CType(Me.numTimerInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblnumTimerInterval
        '
        Me.lblnumTimerInterval.AutoSize = True
        Me.lblnumTimerInterval.Location = New System.Drawing.Point(12, 15)
        Me.lblnumTimerInterval.Name = "lblnumTimerInterval"
        Me.lblnumTimerInterval.Size = New System.Drawing.Size(170, 20)
        Me.lblnumTimerInterval.TabIndex = 0
        Me.lblnumTimerInterval.Text = "Anzeigedauer (ms)"
        '
        'numTimerInterval
        '
        Me.numTimerInterval.Location = New System.Drawing.Point(187, 12)
        Me.numTimerInterval.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.numTimerInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTimerInterval.Name = "numTimerInterval"
        Me.numTimerInterval.Size = New System.Drawing.Size(150, 26)
        Me.numTimerInterval.TabIndex = 1
        '
        'lbltxtBackOpacity
        '
        Me.lbltxtBackOpacity.AutoSize = True
        Me.lbltxtBackOpacity.Location = New System.Drawing.Point(12, 47)
        Me.lbltxtBackOpacity.Name = "lbltxtBackOpacity"
        Me.lbltxtBackOpacity.Size = New System.Drawing.Size(170, 20)
        Me.lbltxtBackOpacity.TabIndex = 2
        Me.lbltxtBackOpacity.Text = "Deckkraft Hintergrund (%)"
        '
        'txtBackOpacity
        '
        Me.txtBackOpacity.Location = New System.Drawing.Point(187, 44)
        Me.txtBackOpacity.Name = "txtBackOpacity"
        Me.txtBackOpacity.Size = New System.Drawing.Size(150, 26)
        Me.txtBackOpacity.TabIndex = 3
        '
        'lblbtnBackColor
        '
        Me.lblbtnBackColor.AutoSize = True
        Me.lblbtnBackColor.Location = New System.Drawing.Point(12, 79)
        Me.lblbtnBackColor.Name = "lblbtnBackColor"
        Me.lblbtnBackColor.Size = New System.Drawing.Size(170, 20)
        Me.lblbtnBackColor.TabIndex = 4
        Me.lblbtnBackColor.Text = "Hintergrundfarbe"
        '
        'btnBackColor
        '
        Me.btnBackColor.Location = New System.Drawing.Point(187, 76)
        Me.btnBackColor.Name = "btnBackColor"
        Me.btnBackColor.Size = New System.Drawing.Size(150, 26)
        Me.btnBackColor.TabIndex = 5
        Me.btnBackColor.UseVisualStyleBackColor = False
        '
        'lblbtnForeColor
        '
        Me.lblbtnForeColor.AutoSize = True
        Me.lblbtnForeColor.Location = New System.Drawing.Point(12, 111)
        Me.lblbtnForeColor.Name = "lblbtnForeColor"
        Me.lblbtnForeColor.Size = New System.Drawing.Size(170, 20)
        Me.lblbtnForeColor.TabIndex = 6
        Me.lblbtnForeColor.Text = "Schriftfarbe"
        '
        'btnForeColor
        '
        Me.btnForeColor.Location = New System.Drawing.Point(187, 108)
        Me.btnForeColor.Name = "btnForeColor"
        Me.btnForeColor.Size = New System.Drawing.Size(150, 26)
        Me.btnForeColor.TabIndex = 7
        Me.btnForeColor.UseVisualStyleBackColor = False
        '
        'lblbtnForeFont
        '
        Me.lblbtnForeFont.AutoSize = True
        Me.lblbtnForeFont.Location = New System.Drawing.Point(12, 143)
        Me.lblbtnForeFont.Name = "lblbtnForeFont"
        Me.lblbtnForeFont.Size = New System.Drawing.Size(170, 20)
        Me.lblbtnForeFont.TabIndex = 8
        Me.lblbtnForeFont.Text = "Schrift"
        '
        'btnForeFont
        '
        Me.btnForeFont.Location = New System.Drawing.Point(187, 140)
        Me.btnForeFont.Name = "btnForeFont"
        Me.btnForeFont.Size = New System.Drawing.Size(150, 26)
        Me.btnForeFont.TabIndex = 9
        Me.btnForeFont.UseVisualStyleBackColor = False
        '
        'lbltxtUDPPort1
        '
        Me.lbltxtUDPPort1.AutoSize = True
        Me.lbltxtUDPPort1.Location = New System.Drawing.Point(12, 175)
        Me.lbltxtUDPPort1.Name = "lbltxtUDPPort1"
        Me.lbltxtUDPPort1.Size = New System.Drawing.Size(170, 20)
        Me.lbltxtUDPPort1.TabIndex = 10
        Me.lbltxtUDPPort1.Text = "UDP-Port 1"
        '
        'txtUDPPort1
        '
        Me.txtUDPPort1.Location = New System.Drawing.Point(187, 172)
        Me.txtUDPPort1.Name = "txtUDPPort1"
        Me.txtUDPPort1.Size = New System.Drawing.Size(150, 26)
        Me.txtUDPPort1.TabIndex = 11
        '
        'lbltxtUDPPort2
        '
        Me.lbltxtUDPPort2.AutoSize = True
        Me.lbltxtUDPPort2.Location = New System.Drawing.Point(12, 207)
        Me.lbltxtUDPPort2.Name = "lbltxtUDPPort2"
        Me.lbltxtUDPPort2.Size = New System.Drawing.Size(170, 20)
        Me.lbltxtUDPPort2.TabIndex = 12
        Me.lbltxtUDPPort2.Text = "UDP-Port 2"
        '
        'txtUDPPort2
        '
        Me.txtUDPPort2.Location = New System.Drawing.Point(187, 204)
        Me.txtUDPPort2.Name = "txtUDPPort2"
        Me.txtUDPPort2.Size = New System.Drawing.Size(150, 26)
        Me.txtUDPPort2.TabIndex = 13
        '
        'lbltxtTCServer
        '
        Me.lbltxtTCServer.AutoSize = True
        Me.lbltxtTCServer.Location = New System.Drawing.Point(12, 239)
        Me.lbltxtTCServer.Name = "lbltxtTCServer"
        Me.lbltxtTCServer.Size = New System.Drawing.Size(170, 20)
        Me.lbltxtTCServer.TabIndex = 14
        Me.lbltxtTCServer.Text = "Server"
        '
        'txtTCServer
        '
        Me.txtTCServer.Location = New System.Drawing.Point(187, 236)
        Me.txtTCServer.Name = "txtTCServer"
        Me.txtTCServer.Size = New System.Drawing.Size(150, 26)
        Me.txtTCServer.TabIndex = 15
        '
        'lbltxtTCPort
        '
        Me.lbltxtTCPort.AutoSize = True
        Me.lbltxtTCPort.Location = New System.Drawing.Point(12, 271)
        Me.lbltxtTCPort.Name = "lbltxtTCPort"
        Me.lbltxtTCPort.Size = New System.Drawing.Size(170, 20)
        Me.lbltxtTCPort.TabIndex = 16
        Me.lbltxtTCPort.Text = "Server-Port"
        '
        'txtTCPort
        '
        Me.txtTCPort.Location = New System.Drawing.Point(187, 268)
        Me.txtTCPort.Name = "txtTCPort"
        Me.txtTCPort.Size = New System.Drawing.Size(150, 26)
        Me.txtTCPort.TabIndex = 17
        '
        'lbltxtTCUserKey
        '
        Me.lbltxtTCUserKey.AutoSize = True
        Me.lbltxtTCUserKey.Location = New System.Drawing.Point(12, 303)
        Me.lbltxtTCUserKey.Name = "lbltxtTCUserKey"
        Me.lbltxtTCUserKey.Size = New System.Drawing.Size(170, 20)
        Me.lbltxtTCUserKey.TabIndex = 18
        Me.lbltxtTCUserKey.Text = "Benutzerschlüssel"
        '
        'txtTCUserKey
        '
        Me.txtTCUserKey.Location = New System.Drawing.Point(187, 300)
        Me.txtTCUserKey.Name = "txtTCUserKey"
        Me.txtTCUserKey.Size = New System.Drawing.Size(150, 26)
        Me.txtTCUserKey.TabIndex = 19
        '
        'chkTCSSL
        '
        Me.chkTCSSL.Location = New System.Drawing.Point(187, 332)
        Me.chkTCSSL.Name = "chkTCSSL"
        Me.chkTCSSL.Size = New System.Drawing.Size(150, 26)
        Me.chkTCSSL.TabIndex = 20
        Me.chkTCSSL.Text = "SSL/TLS"
        '
        'lblKey1
        '
        Me.lblKey1.AutoSize = True
        Me.lblKey1.Location = New System.Drawing.Point(360, 15)
        Me.lblKey1.Name = "lblKey1"
        Me.lblKey1.Size = New System.Drawing.Size(90, 20)
        Me.lblKey1.TabIndex = 21
        Me.lblKey1.Text = "Schlüssel 1"
        '
        'txtKey1Text
        '
        Me.txtKey1Text.Location = New System.Drawing.Point(455, 12)
        Me.txtKey1Text.Name = "txtKey1Text"
        Me.txtKey1Text.Size = New System.Drawing.Size(150, 26)
        Me.txtKey1Text.TabIndex = 22
        '
        'btnKey1Color
        '
        Me.btnKey1Color.Location = New System.Drawing.Point(612, 12)
        Me.btnKey1Color.Name = "btnKey1Color"
        Me.btnKey1Color.Size = New System.Drawing.Size(40, 26)
        Me.btnKey1Color.TabIndex = 23
        Me.btnKey1Color.UseVisualStyleBackColor = False
        '
        'lblKey2
        '
        Me.lblKey2.AutoSize = True
        Me.lblKey2.Location = New System.Drawing.Point(360, 47)
        Me.lblKey2.Name = "lblKey2"
        Me.lblKey2.Size = New System.Drawing.Size(90, 20)
        Me.lblKey2.TabIndex = 24
        Me.lblKey2.Text = "Schlüssel 2"
        '
        'txtKey2Text
        '
        Me.txtKey2Text.Location = New System.Drawing.Point(455, 44)
        Me.txtKey2Text.Name = "txtKey2Text"
        Me.txtKey2Text.Size = New System.Drawing.Size(150, 26)
        Me.txtKey2Text.TabIndex = 25
        '
        'btnKey2Color
        '
        Me.btnKey2Color.Location = New System.Drawing.Point(612, 44)
        Me.btnKey2Color.Name = "btnKey2Color"
        Me.btnKey2Color.Size = New System.Drawing.Size(40, 26)
        Me.btnKey2Color.TabIndex = 26
        Me.btnKey2Color.UseVisualStyleBackColor = False
        '
        'lblKey3
        '
        Me.lblKey3.AutoSize = True
        Me.lblKey3.Location = New System.Drawing.Point(360, 79)
        Me.lblKey3.Name = "lblKey3"
        Me.lblKey3.Size = New System.Drawing.Size(90, 20)
        Me.lblKey3.TabIndex = 27
        Me.lblKey3.Text = "Schlüssel 3"
        '
        'txtKey3Text
        '
        Me.txtKey3Text.Location = New System.Drawing.Point(455, 76)
        Me.txtKey3Text.Name = "txtKey3Text"
        Me.txtKey3Text.Size = New System.Drawing.Size(150, 26)
        Me.txtKey3Text.TabIndex = 28
        '
        'btnKey3Color
        '
        Me.btnKey3Color.Location = New System.Drawing.Point(612, 76)
        Me.btnKey3Color.Name = "btnKey3Color"
        Me.btnKey3Color.Size = New System.Drawing.Size(40, 26)
        Me.btnKey3Color.TabIndex = 29
        Me.btnKey3Color.UseVisualStyleBackColor = False
        '
        'lblKey4
        '
        Me.lblKey4.AutoSize = True
        Me.lblKey4.Location = New System.Drawing.Point(360, 111)
        Me.lblKey4.Name = "lblKey4"
        Me.lblKey4.Size = New System.Drawing.Size(90, 20)
        Me.lblKey4.TabIndex = 30
        Me.lblKey4.Text = "Schlüssel 4"
        '
        'txtKey4Text
        '
        Me.txtKey4Text.Location = New System.Drawing.Point(455, 108)
        Me.txtKey4Text.Name = "txtKey4Text"
        Me.txtKey4Text.Size = New System.Drawing.Size(150, 26)
        Me.txtKey4Text.TabIndex = 31
        '
        'btnKey4Color
        '
        Me.btnKey4Color.Location = New System.Drawing.Point(612, 108)
        Me.btnKey4Color.Name = "btnKey4Color"
        Me.btnKey4Color.Size = New System.Drawing.Size(40, 26)
        Me.btnKey4Color.TabIndex = 32
        Me.btnKey4Color.UseVisualStyleBackColor = False
        '
        'chkShowGSSIname
        '
        Me.chkShowGSSIname.Location = New System.Drawing.Point(360, 140)
        Me.chkShowGSSIname.Name = "chkShowGSSIname"
        Me.chkShowGSSIname.Size = New System.Drawing.Size(290, 26)
        Me.chkShowGSSIname.TabIndex = 33
        Me.chkShowGSSIname.Text = "Gruppenname anzeigen"
        '
        'chkIgnoreConfigFile
        '
        Me.chkIgnoreConfigFile.Location = New System.Drawing.Point(360, 172)
        Me.chkIgnoreConfigFile.Name = "chkIgnoreConfigFile"
        Me.chkIgnoreConfigFile.Size = New System.Drawing.Size(290, 26)
        Me.chkIgnoreConfigFile.TabIndex = 34
        Me.chkIgnoreConfigFile.Text = "Konfigurationsdatei ignorieren"
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(360, 300)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(130, 26)
        Me.btnApply.TabIndex = 35
        Me.btnApply.Text = "Übernehmen"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(360, 332)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(130, 26)
        Me.btnSave.TabIndex = 36
        Me.btnSave.Text = "Speichern"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(500, 332)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(130, 26)
        Me.btnLoad.TabIndex = 37
        Me.btnLoad.Text = "Laden"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(670, 374)
        Me.Controls.Add(Me.lblnumTimerInterval)
        Me.Controls.Add(Me.numTimerInterval)
        Me.Controls.Add(Me.lbltxtBackOpacity)
        Me.Controls.Add(Me.txtBackOpacity)
        Me.Controls.Add(Me.lblbtnBackColor)
        Me.Controls.Add(Me.btnBackColor)
        Me.Controls.Add(Me.lblbtnForeColor)
        Me.Controls.Add(Me.btnForeColor)
        Me.Controls.Add(Me.lblbtnForeFont)
        Me.Controls.Add(Me.btnForeFont)
        Me.Controls.Add(Me.lbltxtUDPPort1)
        Me.Controls.Add(Me.txtUDPPort1)
        Me.Controls.Add(Me.lbltxtUDPPort2)
        Me.Controls.Add(Me.txtUDPPort2)
        Me.Controls.Add(Me.lbltxtTCServer)
        Me.Controls.Add(Me.txtTCServer)
        Me.Controls.Add(Me.lbltxtTCPort)
        Me.Controls.Add(Me.txtTCPort)
        Me.Controls.Add(Me.lbltxtTCUserKey)
        Me.Controls.Add(Me.txtTCUserKey)
        Me.Controls.Add(Me.chkTCSSL)
        Me.Controls.Add(Me.lblKey1)
        Me.Controls.Add(Me.txtKey1Text)
        Me.Controls.Add(Me.btnKey1Color)
        Me.Controls.Add(Me.lblKey2)
        Me.Controls.Add(Me.txtKey2Text)
        Me.Controls.Add(Me.btnKey2Color)
        Me.Controls.Add(Me.lblKey3)
        Me.Controls.Add(Me.txtKey3Text)
        Me.Controls.Add(Me.btnKey3Color)
        Me.Controls.Add(Me.lblKey4)
        Me.Controls.Add(Me.txtKey4Text)
        Me.Controls.Add(Me.btnKey4Color)
        Me.Controls.Add(Me.chkShowGSSIname)
        Me.Controls.Add(Me.chkIgnoreConfigFile)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnLoad)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmConfig"
        Me.Text = "TETRAinfo Einstellungen"
        CType(Me.numTimerInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblnumTimerInterval As Label
    Friend WithEvents numTimerInterval As NumericUpDown
    Friend WithEvents lbltxtBackOpacity As Label
    Friend WithEvents txtBackOpacity As TextBox
    Friend WithEvents lblbtnBackColor As Label
    Friend WithEvents btnBackColor As Button
    Friend WithEvents lblbtnForeColor As Label
    Friend WithEvents btnForeColor As Button
    Friend WithEvents lblbtnForeFont As Label
    Friend WithEvents btnForeFont As Button
    Friend WithEvents lbltxtUDPPort1 As Label
    Friend WithEvents txtUDPPort1 As TextBox
    Friend WithEvents lbltxtUDPPort2 As Label
    Friend WithEvents txtUDPPort2 As TextBox
    Friend WithEvents lbltxtTCServer As Label
    Friend WithEvents txtTCServer As TextBox
    Friend WithEvents lbltxtTCPort As Label
    Friend WithEvents txtTCPort As TextBox
    Friend WithEvents lbltxtTCUserKey As Label
    Friend WithEvents txtTCUserKey As TextBox
    Friend WithEvents chkTCSSL As CheckBox
    Friend WithEvents lblKey1 As Label
    Friend WithEvents txtKey1Text As TextBox
    Friend WithEvents btnKey1Color As Button
    Friend WithEvents lblKey2 As Label
    Friend WithEvents txtKey2Text As TextBox
    Friend WithEvents btnKey2Color As Button
    Friend WithEvents lblKey3 As Label
    Friend WithEvents txtKey3Text As TextBox
    Friend WithEvents btnKey3Color As Button
    Friend WithEvents lblKey4 As Label
    Friend WithEvents txtKey4Text As TextBox
    Friend WithEvents btnKey4Color As Button
    Friend WithEvents chkShowGSSIname As CheckBox
    Friend WithEvents chkIgnoreConfigFile As CheckBox
    Friend WithEvents btnApply As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnLoad As Button
End Class
