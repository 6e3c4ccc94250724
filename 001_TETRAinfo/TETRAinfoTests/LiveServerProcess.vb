Imports System.IO

''' <summary>
''' Runs the live-server stand-in (stubs/LiveServer) for a test: lines go to its standard input,
''' and what it prints is collected.
''' </summary>
Public Class LiveServerProcess
    Implements IDisposable

    Private ReadOnly Server As Process
    Private ReadOnly Printed As New List(Of String)
    Private TrustedFile As String

    Public Sub New(Args As String)
        Dim Dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(Dir.FullName, "stubs", "LiveServer"))
            Dir = Dir.Parent
        Loop
        Dim Dll As String = Directory.GetFiles(Path.Combine(Dir.FullName, "stubs", "LiveServer", "bin"), "LiveServer.dll", SearchOption.AllDirectories).OrderBy(Function(F) File.GetLastWriteTime(F)).Last
        Server = New Process With {.StartInfo = New ProcessStartInfo("dotnet", """" & Dll & """ " & Args) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}}
        AddHandler Server.OutputDataReceived, Sub(s, e)
                                                  If e.Data IsNot Nothing Then SyncLock Printed : Printed.Add(e.Data) : End SyncLock
                                              End Sub
        Server.Start()
        Server.BeginOutputReadLine()
        UiThread.WaitFor(Function() HasPrinted(" on 127.0.0.1:"))
    End Sub

    Public Function HasPrinted(Part As String) As Boolean
        SyncLock Printed
            Return Printed.Any(Function(L) L.Contains(Part))
        End SyncLock
    End Function

    Public ReadOnly Property Output As String
        Get
            SyncLock Printed
                Return String.Join(vbLf, Printed)
            End SyncLock
        End Get
    End Property

    Public Sub Send(Line As String)
        Server.StandardInput.WriteLine(Line)
        Server.StandardInput.Flush()
    End Sub

    ''' <summary>
    ''' Puts the server's certificate into the user's Mono trust store (new-certs, named by its
    ''' OpenSSL subject hash), as a user would before trying TLS; Dispose takes it out again.
    ''' </summary>
    Public Sub TrustCertificate()
        Dim Pem As String
        SyncLock Printed
            Pem = Printed.First(Function(L) L.StartsWith("certificate ")).Substring(12)
        End SyncLock
        Dim Hash As New Process With {.StartInfo = New ProcessStartInfo("openssl", "x509 -hash -noout -in """ & Pem & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}}
        Hash.Start()
        Dim Store As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".config", ".mono", "new-certs", "Trust")
        Directory.CreateDirectory(Store)
        TrustedFile = Path.Combine(Store, Hash.StandardOutput.ReadLine.Trim & ".0")
        File.Copy(Pem, TrustedFile, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If TrustedFile IsNot Nothing Then File.Delete(TrustedFile)
        If Not Server.HasExited Then Server.Kill()
    End Sub
End Class
