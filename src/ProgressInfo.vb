''' <summary>
''' Carries one report for ProgressForm3: the messages, one per label, plus Current and Total
''' counters that start at zero.
''' </summary>
Public Class ProgressInfo
    Public Property Messages() As String()
    Public Sub New(ByVal ParamArray messages() As String)
        Me.Current = 0
        Me.Total = 0
        Me.Messages = messages
    End Sub
    Public Property Current As Integer
    Public Property Total As Integer
End Class
