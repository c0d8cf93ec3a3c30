Imports System.IO
Imports System.Threading

''' <summary>
''' Each instance gets a fresh temp folder name; xUnit builds a new instance for each test and calls
''' Dispose after it, which removes the folder.
''' </summary>
Public Class HttpFileDownloaderTests
    Implements IDisposable
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "zenvira-dl-" & Guid.NewGuid().ToString("N"))

    Private Class Recorder
        Implements IProgress(Of Integer)
        Public ReadOnly Values As New List(Of Integer)
        Public Sub Report(value As Integer) Implements IProgress(Of Integer).Report
            Values.Add(value)
        End Sub
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Async Function DownloadSavesBodyIntoNewFolder() As Task
        ' Dim body(20000) makes 20,001 bytes, and seed 1 makes their content the same on every
        ' run.
        Dim body(20000) As Byte
        Call New Random(1).NextBytes(body)
        ' The sub folder doesn't exist yet, so DownloadAsync must create missing folders.
        Dim save = Path.Combine(dir, "sub", "file.bin")
        Dim progress As New Recorder()
        Using server As New LoopbackServer(200, body)
            Await HttpFileDownloader.DownloadAsync(server.Url & "file.bin", save, progress)
        End Using
        Assert.Equal(body, File.ReadAllBytes(save))
        ' Only the last progress value is checked, and it must reach 100.
        Assert.Equal(100, progress.Values.Last())
    End Function

    <Theory>
    <InlineData(False, "通信エラーが発生しました")>
    <InlineData(True, "ダウンロードがキャンセルまたはタイムアウトしました")>
    Public Async Function FailureThrowsAndLeavesNoFile(cancel As Boolean, message As String) As Task
        Directory.CreateDirectory(dir)
        Dim save = Path.Combine(dir, "file.bin")
        File.WriteAllText(save, "old")
        Using server As New LoopbackServer(404, System.Text.Encoding.ASCII.GetBytes("not found"))
            Dim ex = Await Assert.ThrowsAsync(Of ApplicationException)(
                Function() HttpFileDownloader.DownloadAsync(server.Url, save, Nothing, New CancellationToken(cancel)))
            Assert.Equal(message, ex.Message)
        End Using
        Assert.False(File.Exists(save))
    End Function
End Class
