Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' TCP client whose events are raised from its own receive thread. Received bytes are handed on
''' as a String of one character per byte (Latin-1), so WSSMsgClass gets every byte value back.
''' </summary>
Public Class TCPClientAHK
    Public Event ReceivedData(Data As String)
    Public Event Disconnected(Why As String)
    Public Event Connected(IP As String, Port As Integer)

    ''' <summary>
    ''' Set by the receiver once the WebSocket upgrade is answered. False on each new connection.
    ''' </summary>
    Public WebSocketStarted As Boolean = False

    Public Shared ByteEncoding As Encoding = Encoding.GetEncoding(28591)

    Private Client As TcpClient
    Private DataStream As Stream
    Private Linked As Boolean = False

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return Linked
        End Get
    End Property

    ''' <summary>
    ''' Returns at once. The receive thread connects, raises Connected, then ReceivedData for each
    ''' read, and Disconnected when the connection ends or cannot be made.
    ''' </summary>
    Public Sub Connect(Host As String, Port As Integer)
        WebSocketStarted = False
        Dim T As New Thread(Sub() Receive(Host, Port))
        T.IsBackground = True
        T.Start()
    End Sub

    Private Sub Receive(Host As String, Port As Integer)
        Dim Why As String = "Verbindung beendet"
        Try
            Client = New TcpClient()
            Client.Connect(Host, Port)
            DataStream = OpenStream(Client.GetStream(), Host)
            Linked = True
            RaiseEvent Connected(Client.Client.RemoteEndPoint.ToString, Port)
            Dim Buffer(8191) As Byte
            Do
                Dim n As Integer = DataStream.Read(Buffer, 0, Buffer.Length)
                If n <= 0 Then Exit Do
                RaiseEvent ReceivedData(ByteEncoding.GetString(Buffer, 0, n))
            Loop
        Catch ex As Exception
            Why = ex.Message
        End Try
        Disconnect()
        RaiseEvent Disconnected(Why)
    End Sub

    ''' <summary>
    ''' The plain stream. TCPClientSSL puts TLS on top of it.
    ''' </summary>
    Protected Overridable Function OpenStream(Raw As Stream, Host As String) As Stream
        Return Raw
    End Function

    Public Sub SendData(Data As String)
        SendDataByte(ByteEncoding.GetBytes(Data))
    End Sub

    Public Sub SendDataByte(Data As Byte())
        Try
            DataStream.Write(Data, 0, Data.Length)
        Catch ex As Exception
            Disconnect()
        End Try
    End Sub

    Public Sub Disconnect()
        Linked = False
        Try
            If Client IsNot Nothing Then Client.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
