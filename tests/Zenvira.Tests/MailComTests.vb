Imports System.IO
Imports MimeKit

Public Class MailComTests

    <Fact>
    Public Async Function SmtpSendDeliversToEachRecipientWithExistingAttachment() As Task
        ' A GUID in the subject lets FindMail find this mail among mail from earlier runs.
        Dim subject = "件名テスト " & Guid.NewGuid().ToString("N")
        Dim attach = Path.GetTempFileName()
        File.WriteAllText(attach, "添付ファイル")
        ' The attachments are tab-separated; the missing path and the empty entry after the
        ' trailing tab must be skipped, leaving one attachment.
        Await New MailCom().SmtpSend("127.0.0.1", SmtpPort, SmtpUser, SmtpPass, "from@example.com",
                                     "a@example.com,b@example.com", subject, "本文です。",
                                     attach & vbTab & "/nonexistent/missing.txt" & vbTab)
        Dim mail = FindMail(subject)
        ' Both comma-separated addresses must arrive in the To header of a single mail.
        Assert.Equal({"a@example.com", "b@example.com"}, mail.To.Mailboxes.Select(Function(m) m.Address))
        Assert.Equal("本文です。", mail.TextBody)
        Dim part = CType(Assert.Single(mail.Attachments), MimePart)
        Assert.Equal(Path.GetFileName(attach), part.FileName)
        ' The content, decoded from its transfer encoding, must equal the file's bytes.
        Using ms As New MemoryStream()
            part.Content.DecodeTo(ms)
            Assert.Equal(File.ReadAllBytes(attach), ms.ToArray())
        End Using
        File.Delete(attach)
    End Function

    <Fact>
    Public Async Function SmtpSendWithWrongPasswordThrowsAndSendsNothing() As Task
        Dim subject = "wrong " & Guid.NewGuid().ToString("N")
        ' A failed login must throw, and the single-try FindMail then confirms that nothing was
        ' stored.
        Await Assert.ThrowsAnyAsync(Of Exception)(
            Function() New MailCom().SmtpSend("127.0.0.1", SmtpPort, SmtpUser, SmtpPass & "x", "from@example.com",
                                              "a@example.com", subject, "body", ""))
        Assert.Null(FindMail(subject, 1))
    End Function

    <Fact>
    Public Async Function RelayGetsLongBodyWhole() As Task
        Dim subject = "中継 " & Guid.NewGuid().ToString("N")
        ' The surrogate pair starts at index 7999, across the 8,000-character escape chunks.
        Dim body = New String("あ"c, 7999) & "𠮷" & "終わり"
        ' An address starting with http goes through the relay; port, account, password and sender
        ' are given here as 0 and empty strings.
        Await New MailCom().SmtpSend(RelayUrl, 0, "", "", "", "to@example.com", subject, body, "")
        Dim asm = Reflection.Assembly.GetEntryAssembly()
        Dim expected = String.Join(vbCrLf, {"To: to@example.com", "Subject: " & subject,
                                            "App: " & If(asm?.GetName().Name, ""),
                                            "Version: " & If(asm?.GetName().Version.ToString(), ""), "", body})
        ' Exactly one stored file may hold the subject, and it must match whole, so a long body
        ' that crosses chunk borders arrives without loss or repetition.
        Dim stored = Directory.GetFiles(RelayDir).Select(Function(f) File.ReadAllText(f)).Where(Function(t) t.Contains(subject))
        Assert.Equal(expected, Assert.Single(stored))
    End Function

    ''' <summary>
    ''' LIMIT has its own message; any other reply is quoted, cut to its first 50 characters (the
    ''' 61-character reply here ends at "…456789").
    ''' </summary>
    <Theory>
    <InlineData("LIMIT", "メールの送信回数が上限に達しました。しばらくしてから、もう一度お試しください。")>
    <InlineData("ERROR 6789012345678901234567890123456789012345678901234567890",
                "メールを送れませんでした。（ERROR 67890123456789012345678901234567890123456789）")>
    Public Async Function RelayReplyOtherThanOkThrows(reply As String, message As String) As Task
        Using server As New LoopbackServer(200, System.Text.Encoding.UTF8.GetBytes(reply))
            Dim ex = Await Assert.ThrowsAsync(Of Exception)(
                Function() New MailCom().SmtpSend(server.Url, 0, "", "", "", "to@example.com", "s", "b", ""))
            Assert.Equal(message, ex.Message)
        End Using
    End Function
End Class
