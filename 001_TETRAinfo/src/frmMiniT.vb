' Shows short text notices in a borderless, top-most banner and fades them out after a
' configurable time. Notices come from UDP datagrams on up to two ports and from a websocket link
' over a plain or SSL TCP client whose JSON frames carry radio, SDS, call and status records. A
' second form, frmBack, is kept at the same bounds behind this one at partial opacity as a tinted
' backdrop, while this form's transparency key makes its own background see-through. Form1_Load
' reads My.Settings, then an optional .cfg file, and only then starts the listeners.
' TimerUpstreamConn keeps the TCP link alive and Timer1 triggers the fade.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Encoding
Imports System.Web.Script.Serialization
Imports System.IO

Public Class frmMiniT

    ''' <summary>
    ''' Used only to turn the characters from RandomKey into bytes for the Sec-WebSocket-Key header.
    ''' RandomKey yields codes 32 to 125, and each of these maps to a single byte here.
    ''' </summary>
    Public EncodingDefault As Encoding = GetEncoding("Windows-1252")
    ''' <summary>
    ''' One shared generator, so that keys built in quick succession come from the same sequence.
    ''' </summary>
    Public Globalrandom As Random = New Random

    Friend WithEvents notifyIcon1 As NotifyIcon

    ''' <summary>
    ''' Plain and SSL clients. TimerUpstreamConn keeps only the one chosen by TCSSL, disconnects the
    ''' other and sets it to Nothing. Because these are WithEvents fields, assigning a new instance
    ''' hooks it to the Handles handlers below.
    ''' </summary>
    Public WithEvents TCCl As New TCPClientAHK
    Public WithEvents TCClS1 As New TCPClientSSL
    ''' <summary>
    ''' Time of the last connect attempt. The starting value lies far in the past, so the first
    ''' tick's 60-second check passes and the first attempt happens at once.
    ''' </summary>
    Dim TCClConnectionStart As Date = CDate("01.01.2000 00:00:00")
    ''' <summary>
    ''' Updated on every received chunk and every sent frame. TimerUpstreamConn pings after 55 s
    ''' without sending and drops the link after 200 s without receiving.
    ''' </summary>
    Public TCClReceiveData As Date = Now
    Public TCClSendData As Date = Now

    ''' <summary>
    ''' Holds the tail of the buffer still left after the last frame was parsed. It is prepended to
    ''' the next chunk, is shared by the plain and SSL receive handlers, and is cleared once it
    ''' grows beyond 3200 characters.
    ''' </summary>
    Dim RecDataOffenTCCl As String = ""

    ''' <summary>
    ''' Nine slots indexed by radioID, 0 to 8. They are filled from "radio" records, and each slot's
    ''' BackColor colours the bar of notices from that radio. The slots are recreated empty on load
    ''' and on every disconnect.
    ''' </summary>
    Public TCgeraet(8) As TETRAgeraetClass
    ''' <summary>
    ''' ID of the call shown last. WSReceiveCall uses it so that the end record of that same call
    ''' does not pop up a second notice.
    ''' </summary>
    Dim CurCallID As String = ""

    ''' <summary>
    ''' Milliseconds a notice stays before it fades. Timer1_Tick never fades when the value is
    ''' 998000 or more.
    ''' </summary>
    Public cfgTimerInterval As Integer = 5000

    ''' <summary>
    ''' Fraction from 0 to 1 for frmBack. The config file stores it as a percentage, so 40 in the
    ''' file becomes 0.4.
    ''' </summary>
    Public cfgBackOpacity As Double = 0.4

    Public cfgBackColor As Color = Color.FromArgb(0, 0, 224)
    Public cfgForeColor As Color = Color.FromArgb(0, 0, 0)
    Public cfgForeFont As Font
    ''' <summary>
    ''' An unusual colour used both as BackColor and as TransparencyKey, so that every pixel painted
    ''' in it becomes see-through and only the label and colour bar show over frmBack.
    ''' </summary>
    Public TranspColor As Color = Color.FromArgb(1, 2, 3)

    ''' <summary>
    ''' A port is used only when it is above 1, so 0 means no listener. These values are overwritten
    ''' by SettingsLoad and then by LoadConfig.
    ''' </summary>
    Public UDPPort As Integer = 12121
    Public UDPPort2 As Integer = 0
    Public UDPPort3 As Integer = 0
    Public UDPPort4 As Integer = 0

  
    ''' <summary>
    ''' TimerUpstreamConn acts only when TCServer is not empty and TCPort is above 0. TCSSL picks
    ''' TCClS1 over TCCl, and TCUserkey, when set, is sent as a cookie in the upgrade request.
    ''' </summary>
    Public TCServer As String = ""
    Public TCPort As Integer = 0
    Public TCUserkey As String = ""
    Public TCSSL As Boolean = False

    ''' <summary>
    ''' State object handed to BeginReceive. EndReceive writes the sender's endpoint into e by
    ''' reference, and the handlers do not use it any further.
    ''' </summary>
    Public Class UdpState
        Public e As IPEndPoint
        Public u As UdpClient
    End Class


    ''' <summary>
    ''' mousex and mousey store the cursor's offset from the form's top-left corner at mouse down,
    ''' so the form keeps that offset while it is dragged.
    ''' </summary>
    Public drag As Boolean = False
    Public mousex As Integer = 0
    Public mousey As Integer = 0
    Public MouseInside As Boolean = False


    Private Const HWND_TOPMOST = -1
    Private Const HWND_NOTOPMOST = -2
    Private Const SWP_NOSIZE = &H1
    Private Const SWP_NOMOVE = &H2

    ''' <summary>
    ''' Each client receives one datagram per BeginReceive, so its handler must re-arm it every
    ''' time.
    ''' </summary>
    Private UCl As UdpClient
    Private UCl2 As UdpClient
    Private UCl3 As UdpClient
    Private UCl4 As UdpClient


    ''' <summary>
    ''' The strict comparisons exclude ports 0, 1 and 65535. An old listener is closed before the
    ''' port is bound again. If binding fails, for example because the port is already in use, the
    ''' error is swallowed and this port has no listener.
    ''' </summary>
    Public Sub UDPstart(ByVal Port As Integer)
        If Port > 1 And Port < 65535 Then
            Try
                If UCl IsNot Nothing Then UCl.Close()
                UCl = New UdpClient(Port)
                UCl.EnableBroadcast = True

                Dim s As New UdpState()
                UCl.BeginReceive(New AsyncCallback(AddressOf UDPReceive), s)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Sub UDPstart2(ByVal Port As Integer)
        If Port > 1 And Port < 65535 Then
            Try
                If UCl2 IsNot Nothing Then UCl2.Close()
                UCl2 = New UdpClient(Port)
                UCl2.EnableBroadcast = True

                Dim s As New UdpState()
                UCl2.BeginReceive(New AsyncCallback(AddressOf UDPReceive2), s)
            Catch ex As Exception

            End Try
        End If
    End Sub


    ''' <summary>
    ''' Runs on a thread-pool thread. A datagram whose text starts with "1" is parsed from the
    ''' second character on, and GPS SDS texts are dropped. The key colours are tested 4, 3, 2, 1,
    ''' so a later match overwrites an earlier one and Key1 wins when several keys match. For
    ''' example, with Key3Text "Fire" and Key1Text "North", a GSSI name of "Fire North" gets
    ''' Key1Color.
    ''' </summary>
    Private Sub UDPReceive(ByVal ar As IAsyncResult)
        Try


            Dim s As UdpState = CType(ar.AsyncState, UdpState)

            Dim receiveBytes As Byte() = UCl.EndReceive(ar, s.e)
            Dim message As String = Encoding.UTF8.GetString(receiveBytes)

            ' A datagram that cannot be read or shown is skipped, and the listener is still re-armed
            ' below.
            Try
                ' Only this leading "1" marks a datagram to be handled; any other first character
                ' is ignored.
                If message.StartsWith("1") Then
                    Dim ht As New TETRAnetlite
                    ht.Deserialize = message.Substring(1)
                    If Not ht.Text.StartsWith("SDS: GPS:") Then
                        Dim T As New TextPlus

                        notifyIcon1.Text = TrayText(Now.ToString("HH:mm:ss") & " " & ht.SrcISSIname & " * " & ht.Text)
                        T.Text = ht.SrcISSIname & " * " & ht.Text
                        If My.Settings.ShowGSSIname Then
                            T.Text = ht.SrcISSIname & " * " & ht.Text & " [" & ht.GSSIname & "]"
                        End If

                        ' The check for an empty key is needed because String.Contains("") is
                        ' true, so an empty key text would otherwise colour every message.
                        If My.Settings.Key4Text <> "" Then If ht.GSSIname.Contains(My.Settings.Key4Text) Then T.pbColor = My.Settings.Key4Color

                        If My.Settings.Key3Text <> "" Then If ht.GSSIname.Contains(My.Settings.Key3Text) Then T.pbColor = My.Settings.Key3Color

                        If My.Settings.Key2Text <> "" Then If ht.GSSIname.Contains(My.Settings.Key2Text) Then T.pbColor = My.Settings.Key2Color

                        If My.Settings.Key1Text <> "" Then If ht.GSSIname.Contains(My.Settings.Key1Text) Then T.pbColor = My.Settings.Key1Color

                        ' The foreground window is saved and restored so that popping up the
                        ' banner does not take focus from the window the user was working in.
                        Dim previousWindow As IntPtr = GetForegroundWindow()
                        ShowText(T)
                        SetForegroundWindow(previousWindow)
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Re-arming here keeps the listener alive. If EndReceive itself throws, for example
            ' after UDPstart closed this client, the outer Catch skips the re-arm and this
            ' callback chain ends.
            s = New UdpState()
            UCl.BeginReceive(New AsyncCallback(AddressOf UDPReceive), s)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Mirror of UDPReceive for UCl2, with the same format, filtering and colour order. Keep both
    ''' in step when one of them changes.
    ''' </summary>
    Private Sub UDPReceive2(ByVal ar As IAsyncResult)
        Try

            Dim s As UdpState = CType(ar.AsyncState, UdpState)

            Dim receiveBytes As Byte() = UCl2.EndReceive(ar, s.e)
            Dim message As String = Encoding.UTF8.GetString(receiveBytes)

            ' As in UDPReceive, a datagram that cannot be read or shown is skipped.
            Try
                If message.StartsWith("1") Then
                    Dim ht As New TETRAnetlite
                    ht.Deserialize = message.Substring(1)
                    If Not ht.Text.StartsWith("SDS: GPS:") Then

                        notifyIcon1.Text = TrayText(Now.ToString("HH:mm:ss") & " " & ht.SrcISSIname & " * " & ht.Text)
                        Dim T As New TextPlus
                        T.Text = ht.SrcISSIname & " * " & ht.Text
                        If My.Settings.ShowGSSIname Then
                            T.Text = ht.SrcISSIname & " * " & ht.Text & " [" & ht.GSSIname & "]"
                        End If

                        If My.Settings.Key4Text <> "" Then If ht.GSSIname.Contains(My.Settings.Key4Text) Then T.pbColor = My.Settings.Key4Color

                        If My.Settings.Key3Text <> "" Then If ht.GSSIname.Contains(My.Settings.Key3Text) Then T.pbColor = My.Settings.Key3Color

                        If My.Settings.Key2Text <> "" Then If ht.GSSIname.Contains(My.Settings.Key2Text) Then T.pbColor = My.Settings.Key2Color

                        If My.Settings.Key1Text <> "" Then If ht.GSSIname.Contains(My.Settings.Key1Text) Then T.pbColor = My.Settings.Key1Color

                        Dim previousWindow As IntPtr = GetForegroundWindow()
                        ShowText(T)
                        SetForegroundWindow(previousWindow)
                    End If
                End If
            Catch ex As Exception

            End Try

            s = New UdpState()
            UCl2.BeginReceive(New AsyncCallback(AddressOf UDPReceive2), s)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For example, a 70-character text keeps its first 63 characters, so the NotifyIcon does not
    ''' reject a text that is too long.
    ''' </summary>
    Private Function TrayText(T As String) As String
        ' the tray icon text allows at most 63 characters
        If T.Length > 63 Then Return T.Substring(0, 63)
        Return T
    End Function


    Public Delegate Sub ShowTextDelegate(T As TextPlus)
    ''' <summary>
    ''' Called from socket and UDP threads, so it first marshals itself to the UI thread with
    ''' Invoke, which blocks the caller until the notice is shown. It then sets the label and the
    ''' colour bar, shows both forms and stacks frmBack directly under this form, using DoEvents so
    ''' pending window messages run between the steps. The timer is disabled before the new interval
    ''' is set, so every notice gets a full interval from its own arrival.
    ''' </summary>
    Public Sub ShowText(T As TextPlus)
        If InvokeRequired Then
            Dim d As New ShowTextDelegate(AddressOf ShowText)
            Invoke(d, New Object() {T})
        Else
            lbl1.ForeColor = cfgForeColor
            lbl1.Font = cfgForeFont
            pbColor.BackColor = T.pbColor
            lbl1.Text = T.Text
            frmBack.Enabled = True
            frmBack.Opacity = cfgBackOpacity
            Me.Opacity = 1
            Me.Visible = True
            frmBack.Visible = True
            frmBack.BringToFront()
            Application.DoEvents()
            frmBack.TopMost = True
            frmBack.Refresh()
            Me.BringToFront()
            Me.TopMost = True
            Me.BringToFront()
            Me.Refresh()
            frmBack.Enabled = False
            Application.DoEvents()
            Me.BringToFront()
            Timer1.Enabled = False
            Timer1.Interval = cfgTimerInterval
            Timer1.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Does the same show-and-stack sequence as ShowText but leaves the current text as it is. It
    ''' is used to bring the last notice back from the tray or the menu, so keep both sequences in
    ''' step.
    ''' </summary>
    Public Sub ShowForm()
        frmBack.Enabled = True
        frmBack.Opacity = cfgBackOpacity
        Me.Opacity = 1
        Me.Visible = True
        frmBack.Visible = True
        frmBack.BringToFront()
        Application.DoEvents()
        frmBack.TopMost = True
        frmBack.Refresh()
        Me.BringToFront()
        Me.TopMost = True
        Me.BringToFront()
        Me.Refresh()
        frmBack.Enabled = False
        Application.DoEvents()
        Me.BringToFront()
        Timer1.Enabled = False
        Timer1.Interval = cfgTimerInterval
        Timer1.Enabled = True
    End Sub

    Public Declare Function GetForegroundWindow Lib "user32" () As IntPtr   ' To get the handle of the current foreground window
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean     ' To get focus to the window of the given handle

    ''' <summary>
    ''' When the banner gets focus while the mouse is not over it, the stacking is redone so the
    ''' backdrop stays directly beneath the banner.
    ''' </summary>
    Private Sub frmMiniT_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        If Not MouseInside Then
            frmBack.Enabled = True
            frmBack.BringToFront()
            Me.BringToFront()
            frmBack.Enabled = False
            Me.BringToFront()
        End If
    End Sub

    Public Delegate Sub FadeOutDelegate(i As Integer)
    ''' <summary>
    ''' The fade runs on the UI thread in 101 steps of 10 ms each, so the UI is blocked for about
    ''' one second. The backdrop is scaled by cfgBackOpacity: at step 50 with an opacity of 0.4,
    ''' frmBack is at 0.2 and the banner at 0.5. Both forms then drop TopMost and are hidden.
    ''' </summary>
    Public Sub FadeOut(i As Integer)
        If InvokeRequired Then
            Dim d As New FadeOutDelegate(AddressOf FadeOut)
            Invoke(d, New Object() {i})
        Else

            For i2 As Integer = 100 To 0 Step -1
                System.Threading.Thread.Sleep(10)
                frmBack.Opacity = cfgBackOpacity * i2 / 100
                Me.Opacity = i2 / 100
            Next
            frmBack.TopMost = False
            Me.TopMost = False

            frmBack.Visible = False
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The order matters: the radio slots and transparency are set first, then saved settings and
    ''' the config file are read, and only then are the UDP listeners started, so ports from the
    ''' file take effect. After that the backdrop is sized to this form and a startup notice is
    ''' shown.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        TCgeraet(0) = New TETRAgeraetClass
        TCgeraet(1) = New TETRAgeraetClass
        TCgeraet(2) = New TETRAgeraetClass
        TCgeraet(3) = New TETRAgeraetClass
        TCgeraet(4) = New TETRAgeraetClass
        TCgeraet(5) = New TETRAgeraetClass
        TCgeraet(6) = New TETRAgeraetClass
        TCgeraet(7) = New TETRAgeraetClass
        TCgeraet(8) = New TETRAgeraetClass

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = TranspColor
        Me.TransparencyKey = TranspColor
        lbl1.BackColor = TranspColor
        pbColor.BackColor = TranspColor
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None

        ' Upgrade copies user settings from the previous application version. The flag is then
        ' cleared and saved, so this happens only once after a version change.
        If My.Settings.CallSettingsUpgrade Then
            My.Settings.Upgrade()
            My.Settings.CallSettingsUpgrade = False
            My.Settings.Save()
        End If

        ' The tray icon is created in code and added to the form's components container, so it is
        ' disposed together with the form.
        notifyIcon1 = New NotifyIcon(components)
        notifyIcon1.Icon = My.Resources.MTP850
        notifyIcon1.Text = "miniTETRAinfo"
        notifyIcon1.Visible = True
        notifyIcon1.ContextMenuStrip = mnuTray

        SettingsLoad()

        ' A command line that contains ".cfg" is loaded as a file path. An empty command line
        ' loads TETRAinfo.cfg from the working directory, and any other command line loads no
        ' file.
        If My.Settings.IgnoreConfigFile = False Then
            If Command.Trim <> "" Then If Command.ToLower.Contains(".cfg") Then LoadConfig(Command.Trim)
            If Command.Trim = "" Then LoadConfig("TETRAinfo.cfg")
        End If

        Application.DoEvents()
        If UDPPort > 1 Then UDPstart(UDPPort)
        If UDPPort2 > 1 Then UDPstart2(UDPPort2)


        ' frmBack takes the backdrop colour and has no border, so its bounds match this borderless
        ' form exactly.
        frmBack.BackColor = cfgBackColor
        frmBack.FormBorderStyle = Me.FormBorderStyle
        frmBack.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None

        frmBack.Show()
        frmBack.Opacity = cfgBackOpacity
        frmBack.Bounds = Me.Bounds

        frmBack.BringToFront()
        Me.BringToFront()
        frmBack.Enabled = False
        Application.DoEvents()
        Me.BringToFront()

        Dim T As New TextPlus
        ' Startup notice with the current year. It goes through ShowText like any other message
        ' and fades after cfgTimerInterval.
        T.Text = "TETRAcontrol® - (c) " & Now.ToString("yyyy") & " Musterfirma AG"
        T.pbColor = Color.Blue

        ShowText(T)
    End Sub

   
    ''' <summary>
    ''' Errors while saving are ignored so that closing cannot fail. The tray icon is hidden so that
    ''' it does not linger in the notification area after exit.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            SettingsSave()
            Application.DoEvents()
        Catch ex As Exception

        End Try
        notifyIcon1.Visible = False
    End Sub

    ''' <summary>
    ''' The sizes are applied before the location. An X of -1 in FormLocation means no position was
    ''' saved yet, so the form keeps its start location and that location is stored.
    ''' </summary>
    Public Sub SettingsLoad()
        Me.Height = My.Settings.FormHeight
        Me.Width = My.Settings.FormWidth

        If My.Settings.FormLocation.X = -1 Then
            My.Settings.FormLocation = Me.Location
        Else
            Me.Location = My.Settings.FormLocation
        End If

        cfgBackColor = My.Settings.BackColor
        cfgBackOpacity = My.Settings.BackOpacity
        cfgTimerInterval = My.Settings.TimerInterval
        cfgForeColor = My.Settings.ForeColor
        cfgForeFont = My.Settings.ForeFont
        lbl1.ForeColor = cfgForeColor
        lbl1.Font = cfgForeFont

        UDPPort = My.Settings.UDPPort1
        UDPPort2 = My.Settings.UDPPort2
        UDPPort3 = My.Settings.UDPPort3
        UDPPort4 = My.Settings.UDPPort4

        TCServer = My.Settings.TCServer
        TCPort = My.Settings.TCPort
        TCUserkey = My.Settings.TCUserKey
        TCSSL = My.Settings.TCSSL
    End Sub

    ''' <summary>
    ''' The reverse of SettingsLoad. The key texts, key colours and ShowGSSIname already live in
    ''' My.Settings, so Save persists them as well.
    ''' </summary>
    Public Sub SettingsSave()
        My.Settings.FormHeight = Me.Height
        My.Settings.FormWidth = Me.Width
        My.Settings.FormLocation = Me.Location

        My.Settings.BackColor = cfgBackColor
        My.Settings.BackOpacity = cfgBackOpacity
        My.Settings.TimerInterval = cfgTimerInterval
        My.Settings.ForeFont = cfgForeFont
        My.Settings.ForeColor = cfgForeColor

        My.Settings.UDPPort1 = UDPPort
        My.Settings.UDPPort2 = UDPPort2
        My.Settings.UDPPort3 = UDPPort3
        My.Settings.UDPPort4 = UDPPort4

        My.Settings.TCServer = TCServer
        My.Settings.TCPort = TCPort
        My.Settings.TCUserKey = TCUserkey
        My.Settings.TCSSL = TCSSL

        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Writes one key=value line per setting in Encoding.Default. The two header lines contain no
    ''' "=", so LoadConfig skips them. Opacity is stored as a whole percent (0.4 becomes 40).
    ''' Colours are stored as signed ToArgb values, so opaque (0,0,224) becomes -16776992.
    ''' IgnoreConfigFile is always written as 0.
    ''' </summary>
    Public Sub SaveConfig(Filename As String)
        If Filename = "" Then Filename = "TETRAinfo.cfg"
        Dim sw As StreamWriter = Nothing
        Try
            sw = New StreamWriter(Filename, False, Encoding.Default)

            sw.WriteLine("TETRAinfo Konfigurationsdatei - gespeichert am " & Now.ToString("dd.MM.yyyy HH:mm:ss"))
            sw.WriteLine("---------------")


            sw.WriteLine("TimerInterval=" & cfgTimerInterval.ToString.Trim)
            sw.WriteLine("BackOpacity=" & CInt(cfgBackOpacity * 100).ToString.Trim)

            sw.WriteLine("BackColor=" & cfgBackColor.ToArgb.ToString.Trim)

            sw.WriteLine("ForeFontName=" & cfgForeFont.Name)
            sw.WriteLine("ForeFontSize=" & cfgForeFont.Size.ToString)
            sw.WriteLine("ForeFontStyle=" & CInt(cfgForeFont.Style).ToString)
            sw.WriteLine("ForeColor=" & cfgForeColor.ToArgb.ToString.Trim)

            sw.WriteLine("FormLocationX=" & Me.Location.X.ToString)
            sw.WriteLine("FormLocationY=" & Me.Location.Y.ToString)
            sw.WriteLine("FormWidth=" & Me.Width.ToString)
            sw.WriteLine("FormHeight=" & Me.Height.ToString)

            sw.WriteLine("UDPPort1=" & UDPPort.ToString)
            sw.WriteLine("UDPPort2=" & UDPPort2.ToString)
            

            sw.WriteLine("TCServer=" & TCServer.Trim)
            sw.WriteLine("TCPort=" & TCPort.ToString)
            sw.WriteLine("TCUserKey=" & TCUserkey.Trim)
            sw.WriteLine("TCSSL=" & System.Convert.ToInt32(TCSSL).ToString)

            sw.WriteLine("Key1Text=" & My.Settings.Key1Text)
            sw.WriteLine("Key1Color=" & My.Settings.Key1Color.ToArgb.ToString)
            sw.WriteLine("Key2Text=" & My.Settings.Key2Text)
            sw.WriteLine("Key2Color=" & My.Settings.Key2Color.ToArgb.ToString)
            sw.WriteLine("Key3Text=" & My.Settings.Key3Text)
            sw.WriteLine("Key3Color=" & My.Settings.Key3Color.ToArgb.ToString)
            sw.WriteLine("Key4Text=" & My.Settings.Key4Text)
            sw.WriteLine("Key4Color=" & My.Settings.Key4Color.ToArgb.ToString)

            If My.Settings.ShowGSSIname Then
                sw.WriteLine("ShowGSSIName=1")
            Else
                sw.WriteLine("ShowGSSIName=0")
            End If

            sw.WriteLine("IgnoreConfigFile=0")

            sw.Close()
            sw.Dispose()
            MessageBox.Show("Konfiguratiosdaten in Datei TETRAinfo.cfg gespeichert!", "TETRAinfo", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' The writer is disposed here as well, so a failed write does not leave the file
            ' locked.
            If sw IsNot Nothing Then sw.Dispose()
            MessageBox.Show("Konfigurationsdaten nicht gespeichert: " & ex.Message, "TETRAinfo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads key=value lines. A line is used only if it is longer than 6 characters and contains
    ''' "="; keys match without regard to case. Numbers go through Val, so a value without a leading
    ''' number becomes 0. Only s(1) is used, so a value that contains "=" keeps only the part before
    ''' its second "=". A missing file changes nothing.
    ''' </summary>
    Public Sub LoadConfig(Filename As String)
        If Filename = "" Then Filename = "TETRAinfo.cfg"
        Try
            Dim sr As New StreamReader(Filename, Encoding.Default)

            Dim l As String
            Dim s() As String
            Dim FFName As String = ""
            Dim FFSize As Single = 0
            Dim FFStyle As Integer = 0

            Do Until sr.EndOfStream
                l = sr.ReadLine
                If l.Length > 6 And l.Contains("=") Then
                    s = Split(l, "=")
                    If UBound(s) >= 1 Then
                        ' Each line has its own Try, so one bad value does not stop the lines
                        ' after it.
                        Try
                            If s(0).ToLower = "timerinterval" Then cfgTimerInterval = Val(s(1))
                            If s(0).ToLower = "backopacity" Then cfgBackOpacity = Val(s(1)) / 100
                            If s(0).ToLower = "backcolor" Then cfgBackColor = Color.FromArgb(Val(s(1)))
                            If s(0).ToLower = "forefontname" Then FFName = s(1).Trim
                            If s(0).ToLower = "forefontsize" Then FFSize = Val(s(1))
                            If s(0).ToLower = "forefontstyle" Then FFStyle = Val(s(1))
                            If s(0).ToLower = "forecolor" Then cfgForeColor = Color.FromArgb(Val(s(1)))
                            ' Setting Left, Top, Width or Height raises the Move or Resize
                            ' handlers, which move frmBack along with this form.
                            If s(0).ToLower = "formlocationx" Then Me.Left = Val(s(1))
                            If s(0).ToLower = "formlocationy" Then Me.Top = Val(s(1))
                            If s(0).ToLower = "formwidth" Then Me.Width = Val(s(1))
                            If s(0).ToLower = "formheight" Then Me.Height = Val(s(1))

                            If s(0).ToLower = "udpport1" Then UDPPort = Val(s(1))
                            If s(0).ToLower = "udpport2" Then UDPPort2 = Val(s(1))
                      
                            If s(0).ToLower = "tcport" Then TCPort = Val(s(1))
                            If s(0).ToLower = "tcserver" Then TCServer = s(1)
                            If s(0).ToLower = "tcuserkey" Then TCUserkey = s(1)
                            ' Any value that Val reads as non-zero turns SSL on, and 0 or a
                            ' non-numeric value turns it off.
                            If s(0).ToLower = "tcssl" Then TCSSL = System.Convert.ToBoolean(CInt(Val(s(1).Trim)))

                            If s(0).ToLower = "key1text" Then My.Settings.Key1Text = s(1)
                            If s(0).ToLower = "key1color" Then My.Settings.Key1Color = Color.FromArgb(Val(s(1)))
                            If s(0).ToLower = "key2text" Then My.Settings.Key2Text = s(1)
                            If s(0).ToLower = "key2color" Then My.Settings.Key2Color = Color.FromArgb(Val(s(1)))
                            If s(0).ToLower = "key3text" Then My.Settings.Key3Text = s(1)
                            If s(0).ToLower = "key3color" Then My.Settings.Key3Color = Color.FromArgb(Val(s(1)))
                            If s(0).ToLower = "key4text" Then My.Settings.Key4Text = s(1)
                            If s(0).ToLower = "key4color" Then My.Settings.Key4Color = Color.FromArgb(Val(s(1)))

                            ' This only ever sets the flag and never clears it. Once saved,
                            ' Form1_Load skips config files on later starts.
                            If s(0).ToLower = "ignoreconfigfile" Then If Val(s(1)) = 1 Then My.Settings.IgnoreConfigFile = True

                            If s(0).ToLower = "showgssiname" Then If Val(s(1)) = 1 Then My.Settings.ShowGSSIname = True Else My.Settings.ShowGSSIname = False
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Loop

            sr.Close()
            ' The font is built only after the whole file is read, because its name, size and
            ' style come on separate lines. It needs a name and a size above 1.
            If FFName <> "" AndAlso FFSize > 1 Then
                cfgForeFont = New Font(FFName, FFSize, CType(FFStyle, FontStyle))

                lbl1.ForeColor = cfgForeColor
                lbl1.Font = cfgForeFont
            End If
        Catch ex As FileNotFoundException

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Move, Resize and SizeChanged all copy the bounds so the backdrop always covers exactly the
    ''' banner.
    ''' </summary>
    Private Sub frmMiniT_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        frmBack.Bounds = Me.Bounds


    End Sub

    Private Sub frmMiniT_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        frmBack.Bounds = Me.Bounds

    End Sub

    ''' <summary>
    ''' Screen coordinates from Cursor.Position are used instead of e.Location, because this handler
    ''' also serves lbl1 and pbColor, whose e coordinates are relative to the control. For example,
    ''' with the cursor at (500,300) and the form at (450,280) the offset is (50,20). The restack
    ''' that follows keeps the backdrop beneath the banner after a click.
    ''' </summary>
    Private Sub frmMiniT_MouseDown(sender As Object, e As MouseEventArgs) Handles lbl1.MouseDown, pbColor.MouseDown, Me.MouseDown
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            drag = True
            mousex = Windows.Forms.Cursor.Position.X - Me.Left
            mousey = Windows.Forms.Cursor.Position.Y - Me.Top

        End If
        frmBack.Enabled = True
        frmBack.BringToFront()
        Application.DoEvents()
        Me.BringToFront()

        frmBack.Enabled = False
        Me.BringToFront()
    End Sub

    Private Sub frmMiniT_MouseMove(sender As Object, e As MouseEventArgs) Handles lbl1.MouseMove, pbColor.MouseMove, Me.MouseMove
        ' The form's top-left corner is placed at the cursor minus the stored offset, so the point
        ' that was grabbed stays under the cursor.
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left And drag Then
            Me.Top = Windows.Forms.Cursor.Position.Y - mousey
            Me.Left = Windows.Forms.Cursor.Position.X - mousex
        End If
    End Sub

    Private Sub frmMiniT_MouseUp(sender As Object, e As MouseEventArgs) Handles lbl1.MouseUp, pbColor.MouseUp, Me.MouseUp
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            drag = False
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking switches between no border and a sizable tool-window border, so the banner
    ''' can be resized. The Resize handlers keep frmBack matched while it is.
    ''' </summary>
    Private Sub frmMiniT_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbl1.DoubleClick, Me.MouseDoubleClick
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow Then
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Else
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
        End If
    End Sub


    ''' <summary>
    ''' Once the form is first shown, the two forms are restacked so the backdrop is not left on
    ''' top.
    ''' </summary>
    Private Sub frmMiniT_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        frmBack.Enabled = True
        frmBack.BringToFront()
        Me.BringToFront()
        frmBack.Enabled = False
    End Sub


    Private Sub frmMiniT_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        frmBack.Bounds = Me.Bounds

    End Sub


    ''' <summary>
    ''' Hovering stops the fade, so a notice stays as long as the mouse is over it.
    ''' </summary>
    Private Sub frmMiniT_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter, lbl1.MouseEnter, pbColor.MouseEnter
        MouseInside = True
        Timer1.Enabled = False
        Me.Enabled = True
        Me.Activate()
        Me.Capture = True
    End Sub

    ''' <summary>
    ''' Enabling the timer starts a new interval, so a notice stays at least cfgTimerInterval after
    ''' the mouse leaves.
    ''' </summary>
    Private Sub frmMiniT_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave, lbl1.MouseLeave, pbColor.MouseLeave
        MouseInside = False
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' No fade while the config window is open. An interval of 998000 ms or more keeps the
        ' banner up for good. The timer stops with the fade, so the hidden banner is not faded
        ' again at each interval; ShowText and ShowForm start it again.
        If Not frmConfig.Visible And cfgTimerInterval < 998000 Then Timer1.Enabled = False : FadeOut(1000)
    End Sub

    ''' <summary>
    ''' Ctrl+K stops the fade and opens the config window. Ctrl+Q saves the settings, closes the
    ''' form and ends the process with End.
    ''' </summary>
    Private Sub frmMiniT_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.K And e.Control = True Then
            Timer1.Stop()

            frmConfig.Show()
        End If

        If e.KeyCode = Keys.Q And e.Control = True Then
            SettingsSave()

            Me.Close()
            End
        End If

    End Sub

    Private Sub notifyIcon1_DoubleClick(Sender As Object, e As EventArgs) Handles notifyIcon1.DoubleClick, mniShow.Click
        ' Show the form when the user double clicks on the notify icon.

        ShowForm()

    End Sub

    ''' <summary>
    ''' Settings are saved before closing, and End then stops the process at once.
    ''' </summary>
    Private Sub mniBeenden_Click(sender As Object, e As EventArgs) Handles mniBeenden.Click
        SettingsSave()


        Me.Close()
        End

    End Sub

    ''' <summary>
    ''' The fade timer is stopped and the banner shown, so it stays visible while the config window
    ''' is in use. A minimized config window is restored first.
    ''' </summary>
    Private Sub mniEinstellungen_Click(sender As Object, e As EventArgs) Handles mniEinstellungen.Click
        Timer1.Stop()

        ShowForm()
        frmConfig.Show()
        If frmConfig.WindowState = FormWindowState.Minimized Then frmConfig.WindowState = FormWindowState.Normal
        frmConfig.BringToFront()
    End Sub

#Region "TETRA via RallySRV-Server"


  

    Public Delegate Sub delRecDataTC(ByVal Data As String)
    ''' <summary>
    ''' Socket events may arrive on other threads, so the handler marshals itself to the UI thread,
    ''' where all buffer and slot state is touched. Before the handshake, only a chunk containing
    ''' the accept header matters: it marks the link as upgraded. After that, frames are parsed in a
    ''' loop: text frames (type 1) go to ProcDataTETRAcontrol, pings (9) get a pong with the same
    ''' payload, and other consumed types are dropped.
    ''' </summary>
    Private Sub RecDataTC(ByVal Data As String) Handles TCCl.ReceivedData
        If InvokeRequired Then
            Dim d As New delRecDataTC(AddressOf RecDataTC)
            Invoke(d, New Object() {Data})
        Else
            Data = RecDataOffenTCCl & Data
            RecDataOffenTCCl = ""
            TCClReceiveData = Now

            If Data.ToLower.Contains("sec-websocket-accept:") Then '  "HTTP/1.1 101 Switching Protocols"

                TCCl.WebSocketStarted = True
            ElseIf TCCl.WebSocketStarted Then
                Dim M As WSSMsgClass
                Dim LastLen As Integer = Data.Length
                ' The loop ends when a frame's PacketLen reaches the length of the buffer it was
                ' parsed from. For example, a 150-character buffer with a 100-character and a
                ' 50-character frame: 100 < 150 continues, the second frame gives 50 = 50 and
                ' stops, and the leftover is empty.
                Do
                    M = New WSSMsgClass(Data)
                    LastLen = Data.Length

                    ' We try to process this message if... (again, those aren't all the message types)
                    If Not (M.Type = -1 Or M.Type = 2) Then
                        ' OK if we're good, we can remove this data from the current buffer and actually process it
                        If M.Type = 1 Then ' JSON-Text
                            Data = Data.Substring(M.PacketLen)
                            ProcDataTETRAcontrol(M.Text)
                        Else
                            Data = Data.Substring(M.PacketLen)

                            Select Case M.Type
                                Case 9 ' Ping from Server
                                    TCCl.SendDataByte(WSSencodePong(M.Text))
                                    TCClSendData = Now
                            End Select
                        End If
                    End If
                    ' If we don't process it, then just hope that the buffer will fill up enough to process it later
                Loop While M.PacketLen < LastLen
                RecDataOffenTCCl = Data

                ' Capping the leftover stops a frame that never completes from growing the buffer
                ' without limit.
                If RecDataOffenTCCl.Length > 3200 Then RecDataOffenTCCl = ""

            End If
        End If
    End Sub

    Public Delegate Sub delClientDisConnectedTC(ByVal Why As String)
    ''' <summary>
    ''' After a disconnect all nine slots are emptied, so old names and colours are not used until
    ''' "radio" records arrive on the next link.
    ''' </summary>
    Private Sub ClientDisConnectedTC(ByVal Why As String) Handles TCCl.Disconnected
        If InvokeRequired Then
            Dim d As New delClientDisConnectedTC(AddressOf ClientDisConnectedTC)
            Invoke(d, New Object() {Why})
        Else


            TCgeraet(0) = New TETRAgeraetClass
            TCgeraet(1) = New TETRAgeraetClass
            TCgeraet(2) = New TETRAgeraetClass
            TCgeraet(3) = New TETRAgeraetClass
            TCgeraet(4) = New TETRAgeraetClass
            TCgeraet(5) = New TETRAgeraetClass
            TCgeraet(6) = New TETRAgeraetClass
            TCgeraet(7) = New TETRAgeraetClass
            TCgeraet(8) = New TETRAgeraetClass
        End If
    End Sub

    Public Delegate Sub delClientConnectedTC(ByVal IP As String, ByVal Port As Integer)
    ''' <summary>
    ''' Right after connecting, the HTTP upgrade request for the live feed is sent. Its version
    ''' string comes from the assembly version, for example 1.2.3. The websocket key is 16 random
    ''' printable characters encoded as Base64, which gives 24 characters.
    ''' </summary>
    Private Sub ClientConnectedTC(ByVal IP As String, ByVal Port As Integer) Handles TCCl.Connected
        If InvokeRequired Then
            Dim d As New delClientConnectedTC(AddressOf ClientConnectedTC)
            Invoke(d, New Object() {IP, Port})
        Else

            ' We must respond to this with a GET-request for /live.json, or the server will be very unhappy with us
            Try
                Dim Ressource As String = "/live.json?MaxAnz=1&MaxAlter=60"
                Dim C As String = "GET " & Ressource & " HTTP/1.1" & vbCrLf &
                                  "User-Agent: TETRAinfo v" & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString & vbCrLf
                If TCUserkey <> "" Then C &= "Cookie: UserKey=" & TCUserkey & vbCrLf

                C &= "Host: " & TCServer & vbCrLf

                C &= "Sec-WebSocket-Version: 13" & vbCrLf &
                     "Sec-WebSocket-Key: " & System.Convert.ToBase64String(EncodingDefault.GetBytes(RandomKey(16))) & vbCrLf &
                     "Connection: keep-alive, Upgrade" & vbCrLf &
                     "Upgrade: websocket" & vbCrLf & vbCrLf

                If TCCl.IsConnected Then
                    TCCl.SendData(C)
                    TCClSendData = Now
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region



    Public Delegate Sub delRecDataTCS(ByVal Data As String)
    ''' <summary>
    ''' Mirror of RecDataTC for the SSL client. Both share RecDataOffenTCCl and the send and receive
    ''' timestamps, which works because TimerUpstreamConn keeps only one client at a time.
    ''' </summary>
    Private Sub RecDataTCS(ByVal Data As String) Handles TCClS1.ReceivedData
        If InvokeRequired Then
            Dim d As New delRecDataTCS(AddressOf RecDataTCS)
            Invoke(d, New Object() {Data})
        Else
            Data = RecDataOffenTCCl & Data
            RecDataOffenTCCl = ""
            TCClReceiveData = Now

            If Data.ToLower.Contains("sec-websocket-accept:") Then '  "HTTP/1.1 101 Switching Protocols"

                TCClS1.WebSocketStarted = True
            ElseIf TCClS1.WebSocketStarted Then
                Dim M As WSSMsgClass
                Dim LastLen As Integer = Data.Length
                Do
                    M = New WSSMsgClass(Data)
                    LastLen = Data.Length

                    ' We try to process this message if... (again, those aren't all the message types)
                    If Not (M.Type = -1 Or M.Type = 2) Then
                        ' OK if we're good, we can remove this data from the current buffer and actually process it
                        If M.Type = 1 Then ' JSON-Text
                            Data = Data.Substring(M.PacketLen)
                            ProcDataTETRAcontrol(M.Text)
                        Else
                            Data = Data.Substring(M.PacketLen)

                            Select Case M.Type
                                Case 9 ' Ping from Server
                                    TCClS1.SendDataByte(WSSencodePong(M.Text))
                                    TCClSendData = Now
                            End Select
                        End If
                    End If
                    ' If we don't process it, then just hope that the buffer will fill up enough to process it later
                Loop While M.PacketLen < LastLen
                RecDataOffenTCCl = Data

                If RecDataOffenTCCl.Length > 3200 Then RecDataOffenTCCl = ""

            End If
        End If
    End Sub

    Public Delegate Sub delClientDisConnectedTCS(ByVal Why As String)
    ''' <summary>
    ''' Same reset as ClientDisConnectedTC, for the SSL client.
    ''' </summary>
    Private Sub ClientDisConnectedTCS(ByVal Why As String) Handles TCClS1.Disconnected
        If InvokeRequired Then
            Dim d As New delClientDisConnectedTCS(AddressOf ClientDisConnectedTCS)
            Invoke(d, New Object() {Why})
        Else


            TCgeraet(0) = New TETRAgeraetClass
            TCgeraet(1) = New TETRAgeraetClass
            TCgeraet(2) = New TETRAgeraetClass
            TCgeraet(3) = New TETRAgeraetClass
            TCgeraet(4) = New TETRAgeraetClass
            TCgeraet(5) = New TETRAgeraetClass
            TCgeraet(6) = New TETRAgeraetClass
            TCgeraet(7) = New TETRAgeraetClass
            TCgeraet(8) = New TETRAgeraetClass
        End If
    End Sub

    Public Delegate Sub delClientConnectedTCS(ByVal IP As String, ByVal Port As Integer)
    ''' <summary>
    ''' Same upgrade request as ClientConnectedTC, sent through the SSL client.
    ''' </summary>
    Private Sub ClientConnectedTCS(ByVal IP As String, ByVal Port As Integer) Handles TCClS1.Connected
        If InvokeRequired Then
            Dim d As New delClientConnectedTCS(AddressOf ClientConnectedTCS)
            Invoke(d, New Object() {IP, Port})
        Else

            ' We must respond to this with a GET-request for /live.json, or the server will be very unhappy with us
            Try
                Dim Ressource As String = "/live.json?MaxAnz=1&MaxAlter=60"
                Dim C As String = "GET " & Ressource & " HTTP/1.1" & vbCrLf &
                                  "User-Agent: TETRAinfo v" & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString & vbCrLf
                If TCUserkey <> "" Then C &= "Cookie: UserKey=" & TCUserkey & vbCrLf

                C &= "Host: " & TCServer & vbCrLf

                C &= "Sec-WebSocket-Version: 13" & vbCrLf &
                     "Sec-WebSocket-Key: " & System.Convert.ToBase64String(EncodingDefault.GetBytes(RandomKey(16))) & vbCrLf &
                     "Connection: keep-alive, Upgrade" & vbCrLf &
                     "Upgrade: websocket" & vbCrLf & vbCrLf

                If TCClS1.IsConnected Then
                    TCClS1.SendData(C)
                    TCClSendData = Now
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

#Region "TETRAcontrol"

    ''' <summary>
    ''' A single object is wrapped in brackets so that it can always be read as an array; for
    ''' example, {"type":"sds",...} becomes [{"type":"sds",...}]. Each record type is found by an
    ''' exact substring with no spaces around the colon, and each matching block reads the whole
    ''' array into its own record class. A payload that cannot be parsed is dropped by the outer
    ''' Catch.
    ''' </summary>
    Private Sub ProcDataTETRAcontrol(ByVal T As String)
        Try
            T = T.Trim
            If Not T.StartsWith("[") Then T = "[" & T & "]"
            If T.Contains("""type"":""radio"",") Then

                Dim json_serializer = New JavaScriptSerializer()
                Dim objWSdev As WSdev() = json_serializer.Deserialize(Of WSdev())(T)

                For a As Integer = LBound(objWSdev) To UBound(objWSdev)
                    Dim id As Integer = objWSdev(a).radioID
                    ' radioID values outside 0 to 8 are ignored, so they never index past
                    ' TCgeraet.
                    If id >= 0 And id <= UBound(TCgeraet) Then

                        TCgeraet(id).Idx = objWSdev(a).radioID
                        TCgeraet(id).GSSI = objWSdev(a).GSSI
                        TCgeraet(id).GSSIname = objWSdev(a).GSSIname
                        If objWSdev(a).enaHMD Then TCgeraet(id).HomeDisplay = 1 Else TCgeraet(id).HomeDisplay = 0
                        If objWSdev(a).enaLIP Then TCgeraet(id).LIP = 1 Else TCgeraet(id).LIP = 0
                        If objWSdev(a).enaSDSRC Then TCgeraet(id).RC = 1 Else TCgeraet(id).RC = 0
                        TCgeraet(id).Mode = objWSdev(a).mode
                        TCgeraet(id).Name = objWSdev(a).radioName
                        ' "#RRGGBB" is parsed as hex, and 0x1000000 is subtracted so that the
                        ' two's-complement result has alpha 0xFF. For example, "#FF8000" becomes
                        ' 16744448 - 16777216 = -32768, which is 0xFFFF8000: opaque orange.
                        ' "#000000" gives opaque black.
                        If objWSdev(a).colForeground.Length = 7 Then TCgeraet(id).ForeColor = Color.FromArgb(Integer.Parse(objWSdev(a).colForeground.Replace("#", ""), System.Globalization.NumberStyles.HexNumber) - &H1000000)
                        If objWSdev(a).colBackground.Length = 7 Then TCgeraet(id).BackColor = Color.FromArgb(Integer.Parse(objWSdev(a).colBackground.Replace("#", ""), System.Globalization.NumberStyles.HexNumber) - &H1000000)
                        ' A radio reported as inactive gets a fresh, empty slot.
                        If objWSdev(a).active < 1 Then TCgeraet(id) = New TETRAgeraetClass
                    End If
                Next

            End If
            If T.Contains("""type"":""sds"",") Then
                Dim json_serializer = New JavaScriptSerializer()
                Dim objWSsds As WSsds() = json_serializer.Deserialize(Of WSsds())(T)

                If Not IsNothing(objWSsds(0)) Then

                    For a As Integer = LBound(objWSsds) To UBound(objWSsds)
                        WSReceiveSDS(objWSsds(a))
                    Next

                End If

            End If
            If T.Contains("""type"":""call"",") Then
                Dim json_serializer = New JavaScriptSerializer()
                Dim objWScall As WScall() = json_serializer.Deserialize(Of WScall())(T)

                If Not IsNothing(objWScall(0)) Then

                    For a As Integer = LBound(objWScall) To UBound(objWScall)
                        WSReceiveCall(objWScall(a))
                    Next

                End If


            End If
            If T.Contains("""type"":""status"",") Then

                Dim json_serializer = New JavaScriptSerializer()
                Dim objWSstatus As WSstatus() = json_serializer.Deserialize(Of WSstatus())(T)

                If Not IsNothing(objWSstatus(0)) Then

                    For a As Integer = LBound(objWSstatus) To UBound(objWSstatus)
                        WSReceiveStatus(objWSstatus(a))
                    Next

                End If
            End If
            If T.Contains("""type"":""pos"",") Then

                Dim json_serializer = New JavaScriptSerializer()
                Dim objWSpos As WSpos() = json_serializer.Deserialize(Of WSpos())(T)

                If Not IsNothing(objWSpos(0)) Then

                    For a As Integer = LBound(objWSpos) To UBound(objWSpos)
                    Next

                End If
            End If


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' A record whose tsEnd year is after 2014 counts as ended, and an ended record for the call
    ''' already shown is skipped. Any other record is shown as "SPRICHT" and becomes the current
    ''' call. If srcName just repeats srcSSI, srcOPTA is shown instead when it is longer than 10
    ''' characters. A radioID outside 0 to 8 throws on the slot lookup, and the Catch then drops the
    ''' notice.
    ''' </summary>
    Private Sub WSReceiveCall(ByVal CC As WScall)
        Try
            If CC.tsEnd.Year > 2014 Then 'bedeutet, beendet
                If CC.ID = CurCallID Then Exit Sub
            End If

            CurCallID = CC.ID

            Dim S As String = CC.srcName
            If CC.srcName = CC.srcSSI Then If CC.srcOPTA.Length > 10 Then S = CC.srcOPTA

            Dim T As New TextPlus

            notifyIcon1.Text = TrayText(CC.tsStart.ToLocalTime.ToString("HH:mm:ss") & " " & S & " * SPRICHT")

            T.Text = S & " * SPRICHT"
            If My.Settings.ShowGSSIname Then
                T.Text = S & " * SPRICHT [" & CC.destName & "]"
            End If

            T.pbColor = TCgeraet(CC.radioID).BackColor

            Dim previousWindow As IntPtr = GetForegroundWindow()
            ShowText(T)
            SetForegroundWindow(previousWindow)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The tray text is set before the ProtocolID check, so even an SDS that is then skipped
    ''' updates the tray tooltip. SDS with ProtocolID 195 get the "Alarm:" label, except those
    ''' starting with "Verfügbarkeit:", which show no banner.
    ''' </summary>
    Private Sub WSReceiveSDS(ByVal CC As WSsds)
        Try
            Dim T As New TextPlus

            notifyIcon1.Text = TrayText(CC.ts.ToLocalTime.ToString("HH:mm:ss") & " " & CC.srcName & " * " & CC.text)
            T.Text = CC.srcName & " * SDS: " & CC.text

            If CC.ProtocolID = 195 Then
                If CC.text.StartsWith("Verfügbarkeit:") Then
                    Exit Sub
                End If
                T.Text = CC.srcName & " * Alarm: " & CC.text
            End If

            T.pbColor = TCgeraet(CC.radioID).BackColor

            Dim previousWindow As IntPtr = GetForegroundWindow()
            ShowText(T)
            SetForegroundWindow(previousWindow)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A status text that already contains "tatus" (for example "Status 2") is shown as it is; any
    ''' other text gets a "Status:" prefix, so "frei" becomes "Name * Status: frei".
    ''' </summary>
    Private Sub WSReceiveStatus(ByVal CC As WSstatus)
        Try
            Dim T As New TextPlus

            If CC.statusText.Contains("tatus") Then
                T.Text = CC.srcName & " * " & CC.statusText
                notifyIcon1.Text = TrayText(CC.ts.ToLocalTime.ToString("HH:mm:ss") & " " & CC.srcName & " * " & CC.statusText)
            Else
                T.Text = CC.srcName & " * Status: " & CC.statusText

                notifyIcon1.Text = TrayText(CC.ts.ToLocalTime.ToString("HH:mm:ss") & " " & CC.srcName & " * Status: " & CC.statusText)
            End If


            T.pbColor = TCgeraet(CC.radioID).BackColor

            Dim previousWindow As IntPtr = GetForegroundWindow()
            ShowText(T)
            SetForegroundWindow(previousWindow)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a frame with a one-byte header (FIN and opcode) and a one-byte length followed by the
    ''' UTF-8 payload, with no mask. The text is cut to 100 characters to keep the length in one
    ''' byte. For "TETRAinfo" that gives 11 bytes: 0x89, 0x09 and then 9 payload bytes.
    ''' </summary>
    Public Function WSSencodePing(message As String) As Byte()
        If message.Length > 100 Then message = message.Substring(0, 100)
        Dim tmp As Byte() = UTF8.GetBytes(message)
        Dim wsmsg((tmp.Length) + 1) As Byte ' two bytes for meta data, msg data length already in length of array string

        wsmsg(0) = &H89 'meta Ping Frame, type 9 +1000`0000
        wsmsg(1) = CByte(tmp.Length)

        For n As Integer = 0 To tmp.Length - 1
            wsmsg(n + 2) = tmp(n)
        Next
        Return wsmsg

    End Function

    ''' <summary>
    ''' Same layout as WSSencodePing with opcode 10. RecDataTC and RecDataTCS echo each ping's
    ''' payload through it.
    ''' </summary>
    Public Function WSSencodePong(message As String) As Byte()
        If message.Length > 100 Then message = message.Substring(0, 100)
        Dim tmp As Byte() = UTF8.GetBytes(message)
        Dim wsmsg((tmp.Length) + 1) As Byte ' two bytes for meta data, msg data length already in length of array string

        wsmsg(0) = &H8A 'meta Pong Frame, type 10 +1000`0000
        wsmsg(1) = CByte(tmp.Length)

        For n As Integer = 0 To tmp.Length - 1
            wsmsg(n + 2) = tmp(n)
        Next
        Return wsmsg

    End Function

#End Region

    ''' <summary>
    ''' On each tick, the client not chosen by TCSSL is torn down. If the chosen client is Nothing,
    ''' it is created and connects on a later tick. If it is not connected, a connect is tried at
    ''' most once every 60 s. If it is connected, it pings after 55 s without sending and drops the
    ''' link after 200 s of silence.
    ''' </summary>
    Private Sub TimerUpstreamConn_Tick(sender As Object, e As EventArgs) Handles TimerUpstreamConn.Tick
        Try
            If TCServer <> "" And TCPort > 0 Then
                If TCSSL Then

                    If TCCl IsNot Nothing Then TCCl.Disconnect() : TCCl = Nothing

                    If TCClS1 Is Nothing Then
                        TCClS1 = New TCPClientSSL
                    Else

                        If Not TCClS1.IsConnected Then

                            If Now.Subtract(TCClConnectionStart).TotalSeconds > 60 Then
                                TCClConnectionStart = Now

                                TCClS1.Connect(TCServer, TCPort)
                            End If

                        Else
                            If Now.Subtract(TCClSendData).TotalSeconds > 55 Then
                                TCClS1.SendDataByte(WSSencodePing("TETRAinfo"))
                                TCClSendData = Now
                            End If

                            If Now.Subtract(TCClReceiveData).TotalSeconds > 200 Then
                                TCClS1.Disconnect()
                                Application.DoEvents()
                                ' Setting the client to Nothing makes the next tick create a fresh
                                ' one, which then connects on the tick after that.
                                TCClS1 = Nothing
                            End If
                        End If

                    End If

                Else

                    If TCClS1 IsNot Nothing Then TCClS1.Disconnect() : TCClS1 = Nothing

                    If TCCl Is Nothing Then
                        TCCl = New TCPClientAHK
                    Else

                        If Not TCCl.IsConnected Then

                            If Now.Subtract(TCClConnectionStart).TotalSeconds > 60 Then
                                TCClConnectionStart = Now

                                TCCl.Connect(TCServer, TCPort)
                            End If

                        Else
                            If Now.Subtract(TCClSendData).TotalSeconds > 55 Then
                                TCCl.SendDataByte(WSSencodePing("TETRAinfo"))
                                TCClSendData = Now
                            End If

                            If Now.Subtract(TCClReceiveData).TotalSeconds > 200 Then
                                TCCl.Disconnect()
                                Application.DoEvents()
                                TCCl = Nothing
                            End If
                        End If

                    End If
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub

    Private Sub pbColor_Click(sender As Object, e As EventArgs) Handles pbColor.Click, lbl1.Click, Me.Click
    End Sub

    Private Sub pbColor_MouseClick(sender As Object, e As MouseEventArgs) Handles pbColor.MouseClick, lbl1.MouseClick, Me.MouseClick

    End Sub


    ''' <summary>
    ''' Random.Next excludes the upper bound, so the characters range from code 32 to 125. For
    ''' example, a length of 16 gives 16 printable ASCII characters.
    ''' </summary>
    Public Function RandomKey(Length As Integer) As String
        Dim LChar As Integer = 32
        Dim HChar As Integer = 126
        Dim R As String = ""
        For n As Integer = 0 To Length - 1
            Dim c As Integer = Globalrandom.Next(LChar, HChar)
            R &= Chr(c)
        Next
        Return R
    End Function
End Class
