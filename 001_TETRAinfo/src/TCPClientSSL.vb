Imports System.IO
Imports System.Net.Security

''' <summary>
''' TCPClientAHK over TLS. The host is the server name, and the certificate is checked as the
''' platform checks it.
''' </summary>
Public Class TCPClientSSL
    Inherits TCPClientAHK

    Protected Overrides Function OpenStream(Raw As Stream, Host As String) As Stream
        Dim S As New SslStream(Raw, False)
        S.AuthenticateAsClient(Host)
        Return S
    End Function
End Class
