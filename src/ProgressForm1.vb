''' <summary>
''' Shows a titled dialog that callers update by reporting ProgressInfo through Progress;
''' Progress(Of T) captures the form's synchronization context, so each report is applied on the
''' thread that built the form.
''' </summary>
Public Class ProgressForm1
    Private ReadOnly _progress As IProgress(Of ProgressInfo)

    ''' <summary>
    ''' プログレスバー(ダイアログ１:バーあり)
    ''' </summary>
    ''' <param name="pTitle">タイトル</param>
    Sub New(ByVal pTitle As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'タイトル
        Me.Text = pTitle

        ' 表示更新用 Progress を作成
        _progress = New Progress(Of ProgressInfo)(
        Sub(info)
            Dim lbls As Label() = {LblMsg1, LblMsg2, LblMsg3, LblMsg4, LblMsg5}
            For i = 0 To lbls.Length - 1
                ' Messages fill the labels in order: labels past the array's end are blanked, and
                ' any message after the fifth is not shown.
                If info.Messages IsNot Nothing AndAlso i < info.Messages.Length Then
                    lbls(i).Text = info.Messages(i)
                Else
                    lbls(i).Text = ""
                End If
                lbls(i).Refresh()
            Next

            If info.Total > 0 Then
                'メッセージ３（件数）
                PrgBar.Maximum = info.Total
                ' Value is clamped to Maximum, so with Total 10 and Current 12 the bar is full
                ' while the count reads 10件中12件.
                PrgBar.Value = Math.Min(info.Current, info.Total)
                LblCount.Text = info.Total & "件中" & info.Current & "件"

                ' The bar and count appear only once a report has Total above zero.
                PrgBar.Visible = True
                LblCount.Visible = True
            End If
        End Sub)
    End Sub

    ''' <summary>
    ''' プログレス更新用インターフェース
    ''' </summary>
    Public ReadOnly Property Progress As IProgress(Of ProgressInfo)
        Get
            Return Me._progress
        End Get
    End Property
End Class
