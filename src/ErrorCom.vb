''' <summary>
''' エラー報告ダイアログ(ErrorSendForm)の呼び出し口
''' </summary>
Public Class ErrorCom

    ''' <summary>
    ''' エラー報告メールの送信設定
    ''' </summary>
    Public Structure tSmtpMailInfo
        Public smtpServer As String             'SMTPサーバー(httpで始まれば窓口URL)
        Public smtpPortNo As Integer            'ポート番号
        Public smtpServerAccount As String      'アカウント
        Public smtpServerPassword As String     'パスワード
        Public fromMailAddress As String        '送信元アドレス
        Public toMailAddress As String          '送信先アドレス(カンマ区切り)
    End Structure

    '************************************************************************
    '機能    : エラー報告ダイアログをモーダルで表示する
    '
    '返り値  : DialogResult 強制終了なら Abort
    '************************************************************************
    Public Function ShowErrorSendForm(pAppTitle As String, pAppName As String, pUserID As String, pSmtpInfo As tSmtpMailInfo, pLogFile As String, pSendFile As String) As DialogResult
        ' The form receives every argument unchanged, and Using disposes it as soon as it closes,
        ' even if ShowDialog throws.
        Using frm As New ErrorSendForm(pAppTitle, pAppName, pUserID, pSmtpInfo, pLogFile, pSendFile)
            ' ShowDialog blocks until the form closes and gives the DialogResult it closed with;
            ' the form is disposed before the caller gets that value.
            Return frm.ShowDialog()
        End Using
    End Function

End Class
