Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports MimeKit

' The servers the tests talk to: maildev and the relay stand-in, which .ci/run starts and names in
' ZENVIRA_* variables, and a listener on 127.0.0.1 that a test runs itself.
Friend Module TestServers
    Friend ReadOnly SmtpPort As Integer = CInt(Environment.GetEnvironmentVariable("ZENVIRA_SMTP_PORT"))
    Friend ReadOnly SmtpUser As String = Environment.GetEnvironmentVariable("ZENVIRA_SMTP_USER")
    Friend ReadOnly SmtpPass As String = Environment.GetEnvironmentVariable("ZENVIRA_SMTP_PASS")
    Friend ReadOnly RelayUrl As String = Environment.GetEnvironmentVariable("ZENVIRA_RELAY_URL")
    Friend ReadOnly RelayDir As String = Environment.GetEnvironmentVariable("ZENVIRA_RELAY_DIR")

    ''' <summary>The mail with this subject that maildev stored, or Nothing after the given tries.</summary>
    Friend Function FindMail(subject As String, Optional tries As Integer = 50) As MimeMessage
        For i = 1 To tries
            For Each eml In Directory.GetFiles(Environment.GetEnvironmentVariable("ZENVIRA_MAIL_DIR"), "*.eml")
                Try
                    Dim mail = MimeMessage.Load(eml)
                    If mail.Subject = subject Then Return mail
                Catch ex As Exception ' still being written
                End Try
            Next
            Threading.Thread.Sleep(200)
        Next
        Return Nothing
    End Function
End Module

''' <summary>Answers every request with one status and body until disposed.</summary>
Friend Class LoopbackServer
    Implements IDisposable
    Private ReadOnly listener As New HttpListener()
    Public ReadOnly Url As String

    Public Sub New(status As Integer, body As Byte())
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = $"http://127.0.0.1:{CType(probe.LocalEndpoint, IPEndPoint).Port}/"
        probe.Stop()
        listener.Prefixes.Add(Url)
        listener.Start()
        Task.Run(Sub()
                     Try
                         Do
                             Dim ctx = listener.GetContext()
                             ctx.Response.StatusCode = status
                             ctx.Response.ContentLength64 = body.Length
                             ctx.Response.OutputStream.Write(body, 0, body.Length)
                             ctx.Response.Close()
                         Loop
                     Catch ex As Exception ' listener closed
                     End Try
                 End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
