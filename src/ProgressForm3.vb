''' <summary>
''' Shows a titled form with five message labels that are updated through the exposed Progress
''' object. Each report writes its messages to the labels in order and blanks any label beyond the
''' array. Progress(Of T) posts reports to the synchronization context captured when it is built, so
''' construct the form on the UI thread.
''' </summary>
Public Class ProgressForm3
    'Progress変数
    Private ReadOnly _progress As System.IProgress(Of ProgressInfo)
    Public ReadOnly Property Progress() As System.IProgress(Of ProgressInfo)
        Get
            Return Me._progress
        End Get
    End Property

    Public Sub New(ByVal pTitle As String)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Me.Text = pTitle

        Me._progress = New Progress(Of ProgressInfo)(
                Sub(info)
                    Dim labels() As Label = {Me.LblMsg1, Me.LblMsg2, Me.LblMsg3, Me.LblMsg4, Me.LblMsg5}
                    For i As Integer = 0 To labels.Length - 1
                        If Not info.Messages Is Nothing AndAlso i < info.Messages.Length Then
                            labels(i).Text = info.Messages(i)
                        Else
                            labels(i).Text = ""
                        End If
                        ' Refresh repaints the label at once instead of waiting for a normal paint
                        ' message, so each report is visible before the next one arrives.
                        labels(i).Refresh()
                    Next
                End Sub
        )
    End Sub

End Class
