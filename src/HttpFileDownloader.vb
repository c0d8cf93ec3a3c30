' Streams an HTTP download into a file in 8 KB chunks through one shared HttpClient, reporting
' whole-percent progress when the server sends a length. On any failure the file at savePath is
' deleted and the error is rethrown. Cancellation, timeout and HTTP errors are wrapped in
' ApplicationException.
Imports System.IO
Imports System.Net.Http

Public Class HttpFileDownloader
    ''' <summary>
    ''' Created once by the shared constructor and reused by every call, with a 60-second timeout
    ''' for each request.
    ''' </summary>
    Private Shared ReadOnly _client As HttpClient

    Shared Sub New()
        ' 再利用するHttpClient
        _client = New HttpClient() With {
            .Timeout = TimeSpan.FromSeconds(60)
        }
    End Sub

    Public Shared Async Function DownloadAsync(
        url As String,
        savePath As String,
        Optional progress As IProgress(Of Integer) = Nothing,
        Optional cancelToken As Threading.CancellationToken = Nothing
    ) As Task
        Try
            ' ResponseHeadersRead returns as soon as the headers arrive, so the body is read in
            ' the loop below rather than buffered in memory first.
            Using response As HttpResponseMessage = Await _client.GetAsync(url, HttpCompletionOption.ResponseHeadersRead, cancelToken)
                response.EnsureSuccessStatusCode()

                ' -1 marks a missing Content-Length header, in which case progress is never
                ' reported.
                Dim totalBytes As Long = response.Content.Headers.ContentLength.GetValueOrDefault(-1L)
                Dim totalRead As Long = 0L
                Dim buffer(8191) As Byte

                ' ディレクトリがなければ作成
                Dim saveDir = Path.GetDirectoryName(savePath)
                If Not String.IsNullOrEmpty(saveDir) AndAlso Not Directory.Exists(saveDir) Then
                    Directory.CreateDirectory(saveDir)
                End If

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using outFile As New FileStream(savePath, FileMode.Create, FileAccess.Write, FileShare.None)
                        Dim bytesRead As Integer

                        While True
                            bytesRead = Await stream.ReadAsync(buffer, 0, buffer.Length, cancelToken)
                            If bytesRead = 0 Then Exit While

                            Await outFile.WriteAsync(buffer, 0, bytesRead, cancelToken)
                            totalRead += bytesRead
                            ' For 4096 bytes read of 16384, 409600 / 16384 gives 25.
                            If progress IsNot Nothing AndAlso totalBytes > 0 Then
                                progress.Report(CInt(totalRead * 100 / totalBytes))
                            End If
                        End While
                    End Using
                End Using
            End Using
        Catch ex As TaskCanceledException
            ' HttpClient's own timeout also surfaces as TaskCanceledException, so both cases share
            ' one message.
            If File.Exists(savePath) Then File.Delete(savePath)
            Throw New ApplicationException("ダウンロードがキャンセルまたはタイムアウトしました", ex)
        Catch ex As HttpRequestException
            If File.Exists(savePath) Then File.Delete(savePath)
            Throw New ApplicationException("通信エラーが発生しました", ex)
        Catch ex As Exception
            ' A bare Throw keeps the original exception and its stack trace, after the partial
            ' file is still removed.
            If File.Exists(savePath) Then File.Delete(savePath)
            Throw
        End Try
    End Function
End Class
