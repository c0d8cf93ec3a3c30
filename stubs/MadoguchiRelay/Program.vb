' Stand-in for the mail relay (窓口) web service that MailCom.SmtpSend posts to when its server
' address starts with "http". The real relay is the maker's own service and can't be had here.
' It takes only what MadoguchiSend posts: Kind=MAIL, To, Subject, Body, App and Version,
' form-encoded. Each mail is stored as a UTF-8 file in the given folder and answered "OK"; once
' [limit] mails are stored, it answers "LIMIT"; a wrong Kind or an empty To gets an error text.
'
' Usage: mono MadoguchiRelay.exe <prefix such as http://127.0.0.1:8025/> <folder> [limit]
Imports System.IO
Imports System.Net
Imports System.Text

Module Program

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: MadoguchiRelay <prefix> <folder> [limit]")
            Return 2
        End If
        Dim folder = args(1)
        Dim limit = If(args.Length > 2, CInt(args(2)), Integer.MaxValue)
        Directory.CreateDirectory(folder)
        Dim stored = 0

        Dim listener As New HttpListener()
        listener.Prefixes.Add(args(0))
        listener.Start()
        Console.WriteLine("listening on " & args(0))
        Do
            Dim ctx = listener.GetContext()
            Dim form As New Dictionary(Of String, String)
            Using sr As New StreamReader(ctx.Request.InputStream, Encoding.ASCII)
                For Each pair In sr.ReadToEnd().Split("&"c)
                    Dim kv = pair.Split({"="c}, 2)
                    form(Unescape(kv(0))) = If(kv.Length > 1, Unescape(kv(1)), "")
                Next
            End Using
            Dim answer As String
            If Field(form, "Kind") <> "MAIL" Then
                answer = "ERROR: Kind must be MAIL"
            ElseIf Field(form, "To") = "" Then
                answer = "ERROR: To is empty"
            ElseIf stored >= limit Then
                answer = "LIMIT"
            Else
                stored += 1
                Dim mail = String.Join(vbCrLf, {"To: " & Field(form, "To"), "Subject: " & Field(form, "Subject"),
                                                "App: " & Field(form, "App"), "Version: " & Field(form, "Version"),
                                                "", Field(form, "Body")})
                File.WriteAllText(Path.Combine(folder, $"{Date.Now:yyyyMMddHHmmssfff}_{stored}.txt"), mail, Encoding.UTF8)
                answer = "OK"
            End If
            Dim bytes = Encoding.UTF8.GetBytes(answer)
            ctx.Response.ContentType = "text/plain; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Function

    Private Function Unescape(s As String) As String
        Return Uri.UnescapeDataString(s.Replace("+", " "))
    End Function

    Private Function Field(form As Dictionary(Of String, String), name As String) As String
        Dim value As String = Nothing
        Return If(form.TryGetValue(name, value), value, "")
    End Function

End Module
