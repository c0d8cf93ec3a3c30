' Sends mail in one of two ways. When the server string starts with "http", MadoguchiSend posts
' the message as a URL-encoded form to that URL and checks the plain-text reply. Otherwise,
' MailKit builds a multipart MIME message with the tab-separated attachment files and sends it
' over SMTP. Attachment streams stay open until the send finishes and are closed in Finally. Every
' failure reaches the caller as an exception.
Imports System.Net
Imports MimeKit
Imports MailKit.Net.Smtp
Imports MimeKit.Text

Public Class MailCom

    Private Shared Sub MadoguchiSend(ByVal pUrl As String, ByVal pTo As String, ByVal pSubj As String, ByVal pBody As String)
        ' appが送信元となるよう窓口に送る
        ' 失敗したら例外
        Dim asm As System.Reflection.Assembly =
            System.Reflection.Assembly.GetEntryAssembly()
        ' GetEntryAssembly can return Nothing, for example under an unmanaged host. The
        ' null-conditional operators then make both the name and the version empty strings.
        Dim appName As String = If(asm?.GetName().Name, "")
        Dim appVer As String = If(asm?.GetName().Version.ToString(), "")

        Dim PostFields() As String =
        {
            "Kind", "MAIL",
            "To", pTo,
            "Subject", pSubj,
            "Body", pBody,
            "App", appName,
            "Version", appVer
        }
        Dim postData As New System.Text.StringBuilder()

        ' Names and values alternate, so the loop steps by two. At I=0 it emits "Kind=MAIL", and
        ' every later pair is preceded by "&". Appending "" turns a Nothing value into an empty
        ' string before escaping.
        For I = 0 To PostFields.Length - 2 Step 2
            If postData.Length > 0 Then postData.Append("&")
            postData.Append(Uri.EscapeDataString(PostFields(I))).
                Append("=").Append(EscapeNagai(PostFields(I + 1) & ""))
        Next

        ' ASCII is enough because the escaping leaves only ASCII characters; non-ASCII text is
        ' already percent-encoded as UTF-8.
        Dim PostArray As Byte() = System.Text.Encoding.ASCII.GetBytes(postData.ToString)
        Dim req = CType(HttpWebRequest.Create(pUrl), HttpWebRequest)
        req.Method = "POST"
        req.ContentType = "application/x-www-form-urlencoded"
        ' ContentLength must equal the byte count written below, or the request fails.
        req.ContentLength = PostArray.Length
        req.Timeout = 30000              ' (ミリ秒)
        req.ReadWriteTimeout = 30000      ' (ミリ秒)
        Using postDataStream As System.IO.Stream = req.GetRequestStream()
            ' 送信するデータをリクエストのストリームに書き込む
            postDataStream.Write(PostArray, 0, PostArray.Length)
        End Using

        Dim resStr As String
        Using res As WebResponse = req.GetResponse()
            Using resSt As New System.IO.StreamReader(res.GetResponseStream(), System.Text.Encoding.UTF8)
                ' 応答データの本文を取得
                resStr = resSt.ReadToEnd().Trim()
            End Using
        End Using

        ' The reply is trimmed before comparison. "LIMIT" gets its own message, and any other
        ' reply except "OK" throws with at most its first 50 characters.
        If resStr = "LIMIT" Then
            Throw New System.Exception("メールの送信回数が上限に達しました。" &
                  "しばらくしてから、もう一度お試しください。")
        End If
        If resStr <> "OK" Then
            Throw New System.Exception("メールを送れませんでした。" &
                  "（" & Strings.Left(resStr, 50) & "）")
        End If

    End Sub


    Private Shared Function EscapeNagai(ByVal pMoji As String) As String

        ' URLエンコードする
        ' 8000文字超に対応

        Dim retSb As New System.Text.StringBuilder()
        Dim ind As Integer = 0

        ' Escapes the text in chunks of at most 8000 characters and concatenates the results.
        Do While ind < pMoji.Length
            Dim ln As Integer = Math.Min(8000, pMoji.Length - ind)
            If ln < pMoji.Length - ind Then
                ' Applies only when more text follows the chunk. If the last character of the
                ' chunk is a high surrogate, the chunk is shortened by one so the pair is not
                ' split. For example, with 8001 characters and a high surrogate at index 7999, the
                ' chunk becomes 7999 and the pair starts the next chunk.
                If Char.IsHighSurrogate(pMoji(ind + ln - 1)) Then
                    ln -= 1
                End If
            End If
            retSb.Append(Uri.EscapeDataString(pMoji.Substring(ind, ln)))
            ind += ln
        Loop

        Return retSb.ToString()

    End Function

    Public Async Function SmtpSend(ByVal serv As String, ByVal port As Integer,
                                   ByVal user As String, ByVal pass As String,
                                   ByVal fadr As String, ByVal tadr As String,
                                   ByVal subj As String, ByVal body As String,
                                   ByVal fils As String) As Task
        ' メール送信

        If serv?.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
            ' 内部仕様 Window関数でCOMオブジェクト生成をしている場合、MTA
            ' SendAsyncだと例外するため、代わりに窓口に送信
            Await Task.Run(Sub() MadoguchiSend(serv, tadr, subj, body))
            Return
        End If

        Dim streams As New List(Of System.IO.Stream)()

        Try

            Dim message As New MimeMessage()
            message.From.Add(New MailboxAddress(fadr, fadr))
            ' Each comma-separated entry serves as both display name and address, untrimmed, so a
            ' space after a comma stays in the address.
            Dim tadrarray As String() = tadr.Split(","c)
            For Each tmpstr In tadrarray
                message.To.Add(New MailboxAddress(tmpstr, tmpstr))
            Next
            message.Subject = subj

            Dim vTextPart As New TextPart(TextFormat.Plain)
            vTextPart.Text = body  ' 本文
            Dim vMultipart As New Multipart
            vMultipart.Add(vTextPart)

            Dim filsArray() As String
            filsArray = Split(fils, vbTab)

            For I = 0 To filsArray.Length - 1
                ' Empty entries and paths that do not exist are skipped without any error.
                If filsArray(I) <> "" Then
                    If System.IO.File.Exists(filsArray(I)) Then
                        Dim stream = System.IO.File.OpenRead(filsArray(I))
                        streams.Add(stream) ' 後で解放するため捨てない
                        Dim vMimePart = New MimePart()
                        ' The stream is read only when the message is written out during
                        ' SendAsync, so it must stay open until then; the Finally block below
                        ' closes it.
                        vMimePart.Content = New MimeContent(stream, ContentEncoding.[Default])

                        vMimePart.ContentDisposition = New ContentDisposition(ContentDisposition.Attachment)
                        vMimePart.ContentTransferEncoding = ContentEncoding.Base64
                        vMimePart.FileName = System.IO.Path.GetFileName(filsArray(I))
                        vMultipart.Add(vMimePart)
                    End If
                End If
            Next

            message.Body = vMultipart

            Using client = New SmtpClient()

                ' SecureSocketOptions.Auto lets MailKit choose SSL or STARTTLS from the port and
                ' what the server offers.
                Await client.ConnectAsync(serv, port, MailKit.Security.SecureSocketOptions.Auto)

                ' Note: only needed if the SMTP server requires authentication
                Await client.AuthenticateAsync(user, pass)

                Await client.SendAsync(message)
                Await client.DisconnectAsync(True)
            End Using

        Catch ex As Exception
            ' Rethrowing keeps the original stack trace, and the Finally block still closes all
            ' attachment streams.
            Throw
        Finally
            For Each stream In streams
                stream.Dispose() ' リソース解放
            Next
        End Try

    End Function


End Class
