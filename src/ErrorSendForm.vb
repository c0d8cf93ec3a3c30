' Shows the contents of a saved error log in an editable text box and lets the user mail it or
' quit. The constructor keeps the title, user ID, SMTP settings and two file paths. Load reads the
' log file into the box. The send button calls SendMailErrLog, which mails the edited text through
' MailCom and deletes the log only after the send completes.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

#Region "=== 差出人に返すレポートフォーム"
Partial Friend Class ErrorSendForm
    '--- 変数 --------------------------------------------------------------
    Private _AppTitle As String
    Private _AppName As String
    Private _UserID As String
    ''' <summary>
    ''' Supplies the server, port, account, password and both addresses for SmtpSend.
    ''' </summary>
    Private _SmtpInfo As ErrorCom.tSmtpMailInfo
    Private _LogFile As String
    ''' <summary>
    ''' Handed unchanged to SmtpSend as its last argument; this form never opens it.
    ''' </summary>
    Private _SendFile As String

    Public Sub New(pAppTitle As String, pAppName As String, pUserID As String, pSmtpInfo As ErrorCom.tSmtpMailInfo, pLogFile As String, pSendFile As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Set here before the window is shown; the Shown handler sets it again once the window has
        ' a handle.
        TopMost = True
        '--- 値を控える
        _AppTitle = pAppTitle
        _AppName = pAppName
        _UserID = pUserID
        _SmtpInfo = pSmtpInfo
        _LogFile = pLogFile
        _SendFile = pSendFile

    End Sub

    <DllImport("user32.dll")>
    Private Shared Function SetForegroundWindow(hWnd As IntPtr) As Boolean
    End Function

    Private Sub frmErrorSend_Shown(eventSender As Object, eventArgs As EventArgs) Handles Me.Shown
        Try
            ' Switching TopMost off and on again pushes the window back to the top of the z-order.
            ' Any failure here is ignored because the form still works without focus.
            TopMost = False
            TopMost = True
            Me.BringToFront()
            Me.Activate()
            SetForegroundWindow(Me.Handle)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdEnd_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdEnd.Click
        Try
            ' Abort is left in DialogResult for whoever shows this form to read.
            Me.DialogResult = DialogResult.Abort
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, "例外が発生しました。ErrorSendForm.cmdEnd_Click" & vbNewLine & ex.Message, _AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cmdSendErrLog_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdSendErrLog.Click
        Try
            '=== エラー通知メール
            SendMailErrLog()
        Catch ex As Exception
            MessageBox.Show(Me, "例外が発生しました。ErrorSendForm.cmdSendErrLog_Click" & vbNewLine & ex.Message, _AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmErrorSend_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            Dim errLogStr As String = ""
            '=== 前回のエラーメッセージを表示
            If My.Computer.FileSystem.FileExists(_LogFile) Then
                ' FileShare.ReadWrite lets the log be read even while another handle still has it
                ' open for writing. A missing file just leaves the box empty.
                Using fs As New FileStream(_LogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Using sr As New StreamReader(fs, Encoding.Default)
                        errLogStr = sr.ReadToEnd()
                    End Using
                End Using
            End If
            txtErrLog.Text = errLogStr
        Catch ex As Exception
            MessageBox.Show(Me, "例外が発生しました。ErrorSendForm.frmErrorSend_Load" & vbNewLine & ex.Message, _AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' *************************************************************************************************
    '   機能      : エラーログメール送信
    ' *************************************************************************************************
    Private Async Sub SendMailErrLog()
        Try
            ' The text is trimmed and every "=" becomes ":", so a line "Code=42" is mailed as
            ' "Code:42".
            Dim strBody As String = Replace(Trim(txtErrLog.Text), "=", ":")
            ' A box that is empty or holds only whitespace is refused before the button is
            ' disabled, so the user can still edit and retry.
            If strBody = "" Then
                MessageBox.Show(Me, "報告するエラーの内容がありません。", _AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Dim SendMail As New MailCom
            Dim strSubject As String
            ' With user ID "u01" the subject becomes "エラー報告(u01)"; with no ID the parentheses are
            ' dropped.
            If _UserID <> "" Then
                strSubject = "エラー報告(" & _UserID & ")"
            Else
                strSubject = "エラー報告"
            End If
            ' Disabled while the mail is on its way, so a second click can't send it again.
            cmdSendErrLog.Enabled = False
            Await SendMail.SmtpSend(
                                _SmtpInfo.smtpServer,
                                _SmtpInfo.smtpPortNo,
                                _SmtpInfo.smtpServerAccount,
                                _SmtpInfo.smtpServerPassword,
                                _SmtpInfo.fromMailAddress,
                                _SmtpInfo.toMailAddress,
                                strSubject,
                                strBody,
                                _SendFile)
            MessageBox.Show(Me, "ご協力ありがとうございます。", _AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The log is removed only after SmtpSend returns without error, so a failed send keeps
            ' it for the next time the form loads.
            If My.Computer.FileSystem.FileExists(_LogFile) Then
                My.Computer.FileSystem.DeleteFile(_LogFile)
            End If
            Me.Close()
        Catch ex As Exception
            ' Re-enabled only on failure, because on success the form closes instead.
            cmdSendErrLog.Enabled = True
            MessageBox.Show(Me, "例外が発生しました。ErrorSendForm.SendMailErrLog" & vbNewLine & ex.Message, _AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
#End Region
