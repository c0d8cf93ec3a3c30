' Writes the given text into today's log through LogCom, then opens the error-report dialog through
' ErrorCom for that log file (sent as the attachment too) and prints the DialogResult.
Module Program

    <STAThread>
    Sub Main(args As String())
        If args.Length < 7 Then
            Console.Error.WriteLine("usage: Zenvira.Example <text> <SMTP server or relay URL> <port> <account> <password> <from> <to>")
            Environment.Exit(2)
        End If
        Const AppName As String = "ZenviraExample"
        Dim log As New LogCom(AppName)
        log.LogFileWrite(args(0))
        Dim logFile = log.GetLogDirPath() & "\" & AppName & Format(Now, "yyyyMMdd") & ".log"

        Dim info As New ErrorCom.tSmtpMailInfo With {
            .smtpServer = args(1),
            .smtpPortNo = CInt(args(2)),
            .smtpServerAccount = args(3),
            .smtpServerPassword = args(4),
            .fromMailAddress = args(5),
            .toMailAddress = args(6)
        }
        Console.WriteLine(New ErrorCom().ShowErrorSendForm("Zenvira Example", AppName, "", info, logFile, logFile).ToString())
    End Sub

End Module
