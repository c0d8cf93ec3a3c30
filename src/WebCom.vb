''' <summary>
''' Opens a URL with the shell's default handler after two checks. An empty URL, or no available
''' network interface, shows a message box and returns without opening anything. Any exception
''' raised along the way is shown in a message box and is not passed to the caller.
''' </summary>
Public Class WebCom
    Public Sub New()


    End Sub

    '*************************************************************
    '機能：URLを既存のブラウザで起動する()
    '引数：pURL      URL
    '備考：なし
    '*************************************************************
    Public Sub WebNavigate1(ByVal pURL As String)

        Try
            ' In VB string comparison Nothing equals "", so a null URL also takes this branch.
            If pURL = "" Then
                MessageBox.Show("起動先のURLが指定されていません。", "メッセージ", _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            '「ネットワークの接続状況」が利用可能
            If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then

                MessageBox.Show("ネットワークに接続されていません。" & vbCr & _
                                "ネットワークの接続を確認後してください。" & vbCr & _
                                "確認後に、再度、ソフトをご起動してください。", "エラー", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            Else
                System.Diagnostics.Process.Start(pURL)
            End If
            '既定のブラウザがない時発生
        Catch Webex As System.Net.WebException
            MessageBox.Show(Webex.Message, "通信時の例外", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch Ex As Exception
            MessageBox.Show("呼び出しに失敗しました。" & vbCrLf & _
                            "この現象が続く場合は、サポートにご相談ください。" & vbCrLf & _
                            vbCrLf & Ex.Message, "例外発生", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
