<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program the way its startup does, and waits on its window while it works.
''' </summary>
Module Harness
    ''' <summary>
    ''' Runs My.Application's Startup (the engine's install check), creates the main form through
    ''' My.Forms as the startup does, shows it and waits until both report pages are loaded.
    ''' </summary>
    Function StartProgram() As RightWriterForm
        IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Dim watcher As Timer = WatchDialogs()
        Dim app As New RightWriterDemo.My.MyApplication()
        Dim startup As New StartupEventArgs(New ReadOnlyCollection(Of String)(New String() {}))
        app.GetType().GetMethod("OnStartup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, New Object() {startup})
        Assert.False(startup.Cancel)
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim form As RightWriterForm = RightWriterDemo.My.MyProject.Forms.RightWriterForm
        AddHandler form.Disposed, Sub() watcher.Dispose()
        form.Show()
        WaitFor(Function() form.RightWriteBrowser.Document IsNot Nothing AndAlso form.ResultsBrowser.Document IsNot Nothing AndAlso form.RightWriterSP.Text = "Done")
        Return form
    End Function

    ''' <summary>
    ''' Keeps the window working until the condition holds; fails after 30 seconds, or as soon
    ''' as a dialog went wrong.
    ''' </summary>
    Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(30)
        Do
            CheckDialogs()
            If condition() Then Return
            Assert.True(DateTime.Now < giveUp, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Pastes the text in, clicks Analyze and waits for the finished report.
    ''' </summary>
    Function Analyze(ByVal form As RightWriterForm, ByVal text As String) As String
        form.TextToAnalyzeRTB.Text = text
        form.AnalyzeButton.PerformClick()
        WaitFor(Function() form.AnalyzeButton.Enabled AndAlso form.RightWriterSP.Text = "Done")
        Return form.RightWriteBrowser.Document.Body.InnerHtml
    End Function

    ''' <summary>
    ''' Follows the report's "See summary page" link (#ShowSummary on the report page) and waits
    ''' for the Summary Page.
    ''' </summary>
    Sub ShowSummary(ByVal form As RightWriterForm)
        Dim reportPage As New Uri(IO.Path.Combine(Application.StartupPath, "test.htm"))
        form.RightWriteBrowser.Navigate(reportPage.AbsoluteUri & "#ShowSummary")
        WaitFor(Function() form.ReportTabControl.SelectedTab Is form.SummaryPage)
    End Sub
End Module

''' <summary>
''' Answers the program's dialogs (file dialogs, message boxes, the options and font dialogs) as
''' a person would, while the program waits in them.
''' </summary>
Module Dialogs
    ''' <summary>
    ''' The answers that the test has given for the next dialogs.
    ''' </summary>
    Private ReadOnly pending As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' The dialog last seen open with no answer left for it.
    ''' </summary>
    Private unanswered As Form
    ''' <summary>
    ''' When the unanswered dialog was first seen.
    ''' </summary>
    Private unansweredSince As DateTime
    ''' <summary>
    ''' An answer's exception, or the dialog that no answer closed.
    ''' </summary>
    Private failure As Exception

    ''' <summary>
    ''' Starts a timer that, each time it ticks while a dialog is open, takes the next answer on
    ''' it. A dialog that no answer is left for, and that stays open longer than the spell checker
    ''' takes to close itself, is closed and fails the test with its text.
    ''' </summary>
    Function WatchDialogs() As Timer
        pending.Clear()
        failure = Nothing
        Dim watcher As New Timer With {.Interval = 300}
        AddHandler watcher.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(open) open.Modal)
                If dialog Is Nothing Then Return
                If pending.Count > 0 Then
                    Try
                        pending.Dequeue()(dialog)
                    Catch ex As Exception
                        failure = ex
                        dialog.Close()
                    End Try
                ElseIf dialog IsNot unanswered Then
                    unanswered = dialog
                    unansweredSince = DateTime.Now
                ElseIf DateTime.Now > unansweredSince.AddSeconds(5) Then
                    failure = New InvalidOperationException("An unexpected dialog: " & DialogText(dialog))
                    dialog.Close()
                End If
            End Sub
        watcher.Start()
        Return watcher
    End Function

    ''' <summary>
    ''' Runs the action that opens a dialog, with the answers for it and for the dialogs after it.
    ''' </summary>
    Sub AnswerDialogs(ByVal open As Action, ByVal ParamArray answers() As Action(Of Form))
        Array.ForEach(answers, AddressOf pending.Enqueue)
        open()
        CheckDialogs()
        Assert.True(pending.Count = 0, "a dialog closed before its answers")
    End Sub

    ''' <summary>
    ''' Fails with what went wrong in a dialog.
    ''' </summary>
    Sub CheckDialogs()
        If failure IsNot Nothing Then Throw failure
    End Sub

    ''' <summary>
    ''' The message that a message box shows (Mono's message box keeps it in a field), or else
    ''' the dialog's title.
    ''' </summary>
    Function DialogText(ByVal dialog As Form) As String
        Dim message As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(message Is Nothing, dialog.Text, CStr(message.GetValue(dialog)))
    End Function

    ''' <summary>
    ''' Every control on the dialog, nested ones included.
    ''' </summary>
    Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) AllControls(child).Concat({child}))
    End Function

    ''' <summary>
    ''' Types the file's name into a file dialog and clicks its Open or Save button.
    ''' </summary>
    Sub ChooseFile(ByVal dialog As Form, ByVal fileName As String)
        AllControls(dialog).OfType(Of ComboBox)().First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
        AllControls(dialog).OfType(Of Button)().First(Function(button) button.Text = "Open" OrElse button.Text = "Save").PerformClick()
    End Sub
End Module
