''' <summary>
''' Writes timestamped lines to daily log files under CommonApplicationData\&lt;app&gt;\log, removes
''' old daily files, and opens that folder. Each writer builds its file name as the app name plus a
''' yyyyMMdd date, with an optional suffix. LogFileDelete reads that date back out of the name, so a
''' change to the naming breaks age-based cleanup. Every writer creates the folder on demand and
''' swallows its own errors. The Shared lock serializes file access across all instances, not only
''' within one.
''' </summary>
Public Class LogCom
    Private _AppName As String
    Private _LogDir As String
    Private _PgLogDir As String
    ' Writers take turns: a second open of a file another thread is appending to fails, losing its line.
    Private Shared ReadOnly _WriteLock As New Object

    Public Sub New(pAppName As String)
        _AppName = pAppName
        ' The folder is not created here; the write methods create it before their first append.
        ' For example, app "Foo" gives ...\Foo\log.
        _LogDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & _AppName & "\log"
    End Sub
    ''' <summary>
    ''' Process.Start on a folder path opens it with the shell. Any failure, such as a folder that
    ''' does not exist yet, is ignored.
    ''' </summary>
    Public Sub OpenLogDir()
        Try
            Call System.Diagnostics.Process.Start(_LogDir)
        Catch ex As Exception

        End Try
    End Sub
    Public Function GetLogDirPath() As String

        Return _LogDir

    End Function
    Public Sub LogFileDelete()
        Dim logFiles As System.IO.FileInfo()
        Try
            If My.Computer.FileSystem.DirectoryExists(_LogDir) = True Then
                Dim LimitYmd As String, FileYmd As String
                ' Plain string comparison works because fixed-width yyyyMMdd sorts the same way as
                ' the dates. With <=, a file dated exactly 30 days ago is also deleted.
                LimitYmd = Format(DateAdd(DateInterval.Day, -30, Now), "yyyyMMdd")
                Dim di As New System.IO.DirectoryInfo(_LogDir)
                ' The pattern also matches the _Error and per-thread files, so they age out
                ' together with the main daily file.
                logFiles = di.GetFiles(_AppName & "*.log")
                For f = 0 To UBound(logFiles)
                    ' The 8 characters right after the app name are read as the date. For app
                    ' "Foo" and "Foo.log", this yields ".log". That fails the digit pattern, so
                    ' the undated AppLogFileWrite file is never deleted.
                    FileYmd = Mid(logFiles(f).Name, Len(_AppName) + 1, 8)
                    If FileYmd Like "########" And FileYmd <= LimitYmd Then
                        ' FileIO.FileSystem directly: Mono's My.Computer proxy of this overload deletes a folder instead.
                        FileIO.FileSystem.DeleteFile(logFiles(f).FullName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    End If
                Next f
            End If
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends "[HH:mm:ss] text" plus CRLF in Shift_JIS to the day's file. Empty text writes
    ''' nothing. If anything fails, the same line goes to the day's _Error.log instead. If that also
    ''' fails, the line is dropped.
    ''' </summary>
    Public Sub LogFileWrite(ByVal pNaiyo As String)
        Try
            If pNaiyo <> "" Then
                If My.Computer.FileSystem.DirectoryExists(_LogDir) <> True Then
                    My.Computer.FileSystem.CreateDirectory(_LogDir)
                End If
                Dim dt As String
                ' A single Now snapshot keeps the time prefix and the file date consistent.
                ' Characters 9-14 give the time: "…235907" becomes "[23:59:07]".
                dt = Format(Now, "yyyyMMddHHmmss")
                Dim DtStr As String
                DtStr = "[" & Mid(dt, 9, 2) & ":" & Mid(dt, 11, 2) & ":" & Mid(dt, 13, 2) & "] " & pNaiyo & vbCrLf
                Dim LogFile As String
                LogFile = _LogDir & "\" & _AppName & Mid(dt, 1, 8) & ".log"
                SyncLock _WriteLock
                    Using sw As New System.IO.StreamWriter(LogFile, True, System.Text.Encoding.GetEncoding("shift_jis"))
                        sw.Write(DtStr)
                    End Using
                End SyncLock
            End If
        Catch ex As System.Exception
            ' Fallback path that repeats the steps above with only the file name changed.
            Try
                If pNaiyo <> "" Then
                    If My.Computer.FileSystem.DirectoryExists(_LogDir) <> True Then
                        My.Computer.FileSystem.CreateDirectory(_LogDir)
                    End If
                    Dim dt As String
                    dt = Format(Now, "yyyyMMddHHmmss")
                    Dim DtStr As String
                    DtStr = "[" & Mid(dt, 9, 2) & ":" & Mid(dt, 11, 2) & ":" & Mid(dt, 13, 2) & "] " & pNaiyo & vbCrLf
                    Dim LogFile As String
                    LogFile = _LogDir & "\" & _AppName & Mid(dt, 1, 8) & "_Error.log"
                    SyncLock _WriteLock
                        Using sw As New System.IO.StreamWriter(LogFile, True, System.Text.Encoding.GetEncoding("shift_jis"))
                            sw.Write(DtStr)
                        End Using
                    End SyncLock
                End If
            Catch ex2 As Exception

            End Try


        End Try
    End Sub

    ''' <summary>
    ''' Each thread number gets its own daily file, "&lt;app&gt;&lt;yyyyMMdd&gt;_&lt;no&gt;.log".
    ''' PrintLine supplies the line end, so no vbCrLf is appended here.
    ''' </summary>
    Public Sub ThreadLogFileWrite(ByVal pThreadNo As String, ByVal pNaiyo As String)
        Try
            If pNaiyo <> "" Then
                If My.Computer.FileSystem.DirectoryExists(_LogDir) <> True Then
                    My.Computer.FileSystem.CreateDirectory(_LogDir)
                End If
                Dim dt As String
                dt = Format(Now, "yyyyMMddHHmmss")
                Dim naiyoW As String
                naiyoW = "[" & Mid(dt, 9, 2) & ":" & Mid(dt, 11, 2) & ":" & Mid(dt, 13, 2) & "] " & pNaiyo
                Dim FNum As Integer
                SyncLock _WriteLock
                    ' FreeFile is called inside the lock so two threads cannot both receive the
                    ' same free number before either one opens its file.
                    FNum = FreeFile()
                    Call FileOpen(FNum, _LogDir & "\" & _AppName & Mid(dt, 1, 8) & "_" & pThreadNo & ".log", OpenMode.Append)
                    Call PrintLine(FNum, naiyoW)
                    Call FileClose(FNum)
                End SyncLock
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes to a single undated "&lt;app&gt;.log" that LogFileDelete never removes.
    ''' </summary>
    Public Sub AppLogFileWrite(ByVal pNaiyo As String)
        Try
            If pNaiyo <> "" Then
                If My.Computer.FileSystem.DirectoryExists(_LogDir) <> True Then
                    My.Computer.FileSystem.CreateDirectory(_LogDir)
                End If
                Dim dt As String
                dt = Format(Now, "yyyyMMddHHmmss")
                Dim DtStr As String
                DtStr = "[" & Mid(dt, 9, 2) & ":" & Mid(dt, 11, 2) & ":" & Mid(dt, 13, 2) & "] " & pNaiyo
                Dim FNum As Integer
                SyncLock _WriteLock
                    FNum = FreeFile()
                    Call FileOpen(FNum, _LogDir & "\" & _AppName & ".log", OpenMode.Append)
                    Call PrintLine(FNum, DtStr)
                    Call FileClose(FNum)
                End SyncLock
            End If
        Catch ex As System.Exception

        End Try
    End Sub
End Class
