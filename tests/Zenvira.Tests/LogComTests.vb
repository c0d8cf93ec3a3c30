Imports System.IO
Imports System.Text

' LogCom writes under CommonApplicationData, which only root may write on Mono.
Public Class LogComTests
    Implements IDisposable
    ''' <summary>
    ''' A random app name keeps each test's log folder apart from other runs and from real logs.
    ''' </summary>
    Private ReadOnly app As String = "ZenviraTest" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly log As New LogCom(app)
    Private ReadOnly today As String = Format(Now, "yyyyMMdd")

    Private Function LogPath(name As String) As String
        Return log.GetLogDirPath() & "\" & name
    End Function

    Private Function ReadSjis(name As String) As String
        Return File.ReadAllText(LogPath(name), Encoding.GetEncoding("shift_jis"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The log path is built with backslashes, so they become slashes before the parent folder,
        ' the app's own, is found and removed whole.
        Dim appDir = Path.GetDirectoryName(log.GetLogDirPath().Replace("\", "/"))
        If Directory.Exists(appDir) Then Directory.Delete(appDir, True)
    End Sub

    <Fact>
    Public Sub LogFileWriteAppendsShiftJisLine()
        ' An empty message writes nothing; not even the log folder is created.
        log.LogFileWrite("")
        Assert.False(Directory.Exists(LogPath("")))
        log.LogFileWrite("エラー発生")
        log.LogFileWrite("2行目")
        ' Each call appends one line, "[hh:mm:ss] text" plus CRLF, in Shift_JIS.
        Assert.Matches("^\[\d\d:\d\d:\d\d\] エラー発生\r\n\[\d\d:\d\d:\d\d\] 2行目\r\n$", ReadSjis(app & today & ".log"))
    End Sub

    <Fact>
    Public Sub LogFileWriteFallsBackToErrorLog()
        ' A folder with the log file's name blocks the normal file, so the text must go to that
        ' day's _Error.log.
        Directory.CreateDirectory(LogPath(app & today & ".log"))
        log.LogFileWrite("退避")
        Assert.Matches("^\[\d\d:\d\d:\d\d\] 退避\r\n$", ReadSjis(app & today & "_Error.log"))
    End Sub

    <Fact>
    Public Sub ThreadAndAppLogsGetTheirOwnFiles()
        log.ThreadLogFileWrite("3", "thread")
        log.AppLogFileWrite("app")
        ' A thread log adds "_" and the thread ID after the date, and the app log has no date;
        ' either line ending is accepted.
        Assert.Matches("^\[\d\d:\d\d:\d\d\] thread\r?\n$", File.ReadAllText(LogPath(app & today & "_3.log")))
        Assert.Matches("^\[\d\d:\d\d:\d\d\] app\r?\n$", File.ReadAllText(LogPath(app & ".log")))
    End Sub

    <Fact>
    Public Sub LogFileDeleteRemovesLogsOf30DaysAndOlder()
        Directory.CreateDirectory(LogPath(""))
        Dim old = Format(Now.AddDays(-30), "yyyyMMdd")
        Dim recent = Format(Now.AddDays(-29), "yyyyMMdd")
        Dim names = {app & old & ".log", app & old & "_Error.log", app & recent & ".log", app & ".log"}
        For Each name In names
            File.WriteAllText(LogPath(name), "x")
        Next
        log.LogFileDelete()
        Assert.Equal({False, False, True, True}, names.Select(Function(n) File.Exists(LogPath(n))).ToArray())
    End Sub
End Class
