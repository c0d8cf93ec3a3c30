Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports System.Windows.Forms

' The forms run under the X display that .ci/run starts. Reports and clicks are posted to the UI
' thread, so the tests pump its messages.
Public Class FormTests
    ''' <summary>
    ''' Names of the five message labels that the progress forms are checked on; Texts reads them in
    ''' this order, so the expected arrays follow it.
    ''' </summary>
    Private Shared ReadOnly Labels As String() = {"LblMsg1", "LblMsg2", "LblMsg3", "LblMsg4", "LblMsg5"}

    ' Mono's WindowsFormsSynchronizationContext posts to the first UI thread only, so every form
    ' runs on one thread, as in a program.
    Private Shared ReadOnly UiQueue As New Concurrent.BlockingCollection(Of Action)

    Shared Sub New()
        ' One background thread drains UiQueue for the whole run, since the static constructor
        ' runs once per type; being background, it doesn't keep the test process alive.
        Dim ui As New Thread(Sub()
                                 For Each item In UiQueue.GetConsumingEnumerable()
                                     item()
                                 Next
                             End Sub) With {.IsBackground = True}
        ' Windows Forms needs a single-threaded apartment, and it must be set before Start.
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
    End Sub

    ''' <summary>
    ''' Queues work on the UI thread and blocks until it ends; an exception there is captured and
    ''' rethrown here with its original stack, so the test reports the real failure. Calls must not
    ''' nest: an inner call would wait on the thread that is busy running the outer one.
    ''' </summary>
    Private Shared Sub OnUiThread(work As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Using done As New ManualResetEventSlim()
            UiQueue.Add(Sub()
                            Try
                                work()
                            Catch ex As Exception
                                failure = ExceptionDispatchInfo.Capture(ex)
                            End Try
                            ' Set in both the normal and the failing path, so the wait below can't
                            ' hang after an exception.
                            done.Set()
                        End Sub)
            done.Wait()
        End Using
        failure?.Throw()
    End Sub

    ''' <summary>
    ''' Forms whose type lacks this private field give Nothing, which is how ClickThrough tells a
    ''' message box from the form under test.
    ''' </summary>
    Private Shared Function TextField(f As Form) As FieldInfo
        Return f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>
    ''' Ten rounds of DoEvents with a 20 ms sleep, about 200 ms, let posted reports and clicks run
    ''' before the assertions.
    ''' </summary>
    Private Shared Sub Pump()
        For i = 1 To 10
            Application.DoEvents()
            Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>
    ''' Find also searches nested controls and takes the first match; a name that isn't found throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Shared Function Texts(f As Form, names As String()) As String()
        Return names.Select(Function(n) f.Controls.Find(n, True)(0).Text).ToArray()
    End Function

    ''' <summary>
    ''' Runs show on a UI thread while a timer closes each message box, noting its text (Mono's
    ''' MessageBoxForm keeps it in msgbox_text), and otherwise presses the next of the buttons on the
    ''' open form once each earlier press has brought its message box.
    ''' </summary>
    Private Shared Function ClickThrough(show As Action, ParamArray buttons As String()) As List(Of String)
        Dim messages As New List(Of String)
        OnUiThread(Sub()
                       ' pressed counts the buttons clicked so far; ticks counts 200 ms timer
                       ' ticks, so the cutoff of 150 ticks below is about 30 seconds.
                       Dim pressed = 0, ticks = 0
                       Using timer As New Windows.Forms.Timer With {.Interval = 200}
                           AddHandler timer.Tick,
                               Sub()
                                   ticks += 1
                                   Dim forms = Application.OpenForms.Cast(Of Form)().ToList()
                                   ' An open message box comes first: its text is recorded and it
                                   ' is closed before any further button press.
                                   Dim box = forms.FirstOrDefault(Function(f) TextField(f) IsNot Nothing)
                                   If box IsNot Nothing Then
                                       messages.Add(CStr(TextField(box).GetValue(box)))
                                       box.Close()
                                   ElseIf pressed < buttons.Length AndAlso messages.Count >= pressed AndAlso forms.Any() Then
                                       Dim button = CType(forms(0).Controls(buttons(pressed)), Button)
                                       pressed += 1
                                       ' BeginInvoke runs the click after this Tick handler
                                       ' returns, so a modal box opened by the click doesn't run
                                       ' inside the timer callback.
                                       forms(0).BeginInvoke(New Action(AddressOf button.PerformClick))
                                   ElseIf ticks > 150 Then
                                       forms.ForEach(Sub(f) f.Close())
                                   End If
                               End Sub
                           timer.Start()
                           ' show must run a modal loop such as ShowDialog, which keeps the timer
                           ' ticking; the timer is disposed once show returns.
                           show()
                       End Using
                   End Sub)
        ' The list is filled on the UI thread, and OnUiThread has already waited for that work, so
        ' it is complete here.
        Return messages
    End Function

    ''' <summary>
    ''' The second report replaces the first: labels it leaves out become empty, and Total 0 hides
    ''' the bar. With Total 200 and Current 250, the bar's value stays at 200 while the count text
    ''' still shows 250.
    ''' </summary>
    <Theory>
    <InlineData(0, 0, False, 0, "")>
    <InlineData(200, 250, True, 200, "200件中250件")>
    Public Sub ProgressForm1ShowsMessagesAndCount(total As Integer, current As Integer, barShown As Boolean, value As Integer, count As String)
        OnUiThread(Sub()
                       Using f As New ProgressForm1("集計中")
                           f.Show()
                           f.Progress.Report(New ProgressInfo("1", "2", "3", "4", "5"))
                           f.Progress.Report(New ProgressInfo("一", "二") With {.Total = total, .Current = current})
                           Pump()
                           Assert.Equal("集計中", f.Text)
                           Assert.Equal({"一", "二", "", "", ""}, Texts(f, Labels))
                           Dim bar = CType(f.Controls.Find("PrgBar", True)(0), ProgressBar)
                           Assert.Equal(barShown, bar.Visible)
                           Assert.Equal(value, bar.Value)
                           Assert.Equal(count, Texts(f, {"LblCount"})(0))
                       End Using
                   End Sub)
    End Sub

    ''' <summary>
    ''' Each form is built by reflection with the title as its only argument, and Progress is read
    ''' late-bound; a report of six messages is given, and the five labels must hold the first five.
    ''' </summary>
    <Theory>
    <InlineData(GetType(ProgressForm2))>
    <InlineData(GetType(ProgressForm3))>
    Public Sub ProgressForm2And3ShowFiveMessages(formType As Type)
        OnUiThread(Sub()
                       Using f = CType(Activator.CreateInstance(formType, "処理中"), Form)
                           f.Show()
                           Dim progress As IProgress(Of ProgressInfo) = CallByName(f, "Progress", CallType.Get)
                           progress.Report(New ProgressInfo("1", "2", "3", "4", "5", "6"))
                           Pump()
                           Assert.Equal("処理中", f.Text)
                           Assert.Equal({"1", "2", "3", "4", "5"}, Texts(f, Labels))
                       End Using
                   End Sub)
    End Sub

    ''' <summary>
    ''' Writes the text as Shift_JIS bytes into a new temp file, which serves as both the log and
    ''' the attachment.
    ''' </summary>
    Private Shared Function NewLog(text As String) As String
        Dim log = Path.GetTempFileName()
        File.WriteAllBytes(log, System.Text.Encoding.GetEncoding("shift_jis").GetBytes(text))
        Return log
    End Function

    ''' <summary>
    ''' Settings for the maildev server named by the ZENVIRA_* variables; only the password varies,
    ''' so a test can make the login fail.
    ''' </summary>
    Private Shared Function SmtpInfo(password As String) As ErrorCom.tSmtpMailInfo
        Return New ErrorCom.tSmtpMailInfo With {.smtpServer = "127.0.0.1", .smtpPortNo = SmtpPort,
            .smtpServerAccount = SmtpUser, .smtpServerPassword = password,
            .fromMailAddress = "app@example.com", .toMailAddress = "support@example.com"}
    End Function

    ''' <summary>
    ''' The user ID appears in the subject, so a fresh GUID lets FindMail pick this run's mail. In
    ''' the expected body, "=" from the log has become ":" and CRLF has become LF. The log must also
    ''' be the only attachment, under its own name. One thank-you box must appear, and the log must
    ''' be gone after sending.
    ''' </summary>
    <Fact>
    Public Sub ErrorReportSendsLogAndDeletesIt()
        Dim user = Guid.NewGuid().ToString("N")
        Dim log = NewLog("[10:00:00] 売上=100 で失敗しました" & vbCrLf)
        Dim messages = ClickThrough(Sub() Call New ErrorCom().ShowErrorSendForm("テスト", "ZenviraTest", user, SmtpInfo(SmtpPass), log, log), "cmdSendErrLog")
        Dim mail = FindMail("エラー報告(" & user & ")")
        Assert.Equal("[10:00:00] 売上:100 で失敗しました" & vbLf, mail.TextBody)
        Assert.Equal(Path.GetFileName(log), Assert.Single(mail.Attachments).ContentDisposition.FileName)
        Assert.Equal({"ご協力ありがとうございます。"}, messages)
        Assert.False(File.Exists(log))
    End Sub

    ''' <summary>
    ''' Three ways the report isn't sent: End pressed at once, Send on an empty log, and Send with a
    ''' wrong password. In each, the dialog returns Abort, at most one box appears, and the log
    ''' stays.
    ''' </summary>
    <Theory>
    <InlineData("[10:00:00] 失敗", "", "", "cmdEnd")>
    <InlineData("", "", "報告するエラーの内容がありません。", "cmdSendErrLog,cmdEnd")>
    <InlineData("[10:00:00] 失敗", "x", "例外が発生しました。ErrorSendForm.SendMailErrLog", "cmdSendErrLog,cmdEnd")>
    Public Sub ErrorReportNotSentKeepsLog(text As String, wrongPass As String, message As String, buttons As String)
        Dim user = Guid.NewGuid().ToString("N")
        Dim log = NewLog(text)
        Dim result As DialogResult
        Dim messages = ClickThrough(Sub() result = New ErrorCom().ShowErrorSendForm("テスト", "ZenviraTest", user, SmtpInfo(SmtpPass & wrongPass), log, log), buttons.Split(","c))
        Assert.Equal(DialogResult.Abort, result)
        Assert.Equal(If(message = "", 0, 1), messages.Count)
        Assert.StartsWith(message, String.Concat(messages))
        Assert.True(File.Exists(log))
        ' A single try checks the mail folder once instead of waiting 50 rounds of 200 ms.
        Assert.Null(FindMail("エラー報告(" & user & ")", 1))
        File.Delete(log)
    End Sub

    ''' <summary>
    ''' An empty URL must bring exactly one warning box, which ClickThrough records and closes
    ''' without pressing any button.
    ''' </summary>
    <Fact>
    Public Sub WebNavigateWarnsOfEmptyUrl()
        Assert.Equal({"起動先のURLが指定されていません。"}, ClickThrough(Sub() Call New WebCom().WebNavigate1("")))
    End Sub
End Class
