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
        Dim app As New RightWriterDemo.My.MyApplication()
        Dim startup As New StartupEventArgs(New ReadOnlyCollection(Of String)(New String() {}))
        app.GetType().GetMethod("OnStartup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, New Object() {startup})
        Assert.False(startup.Cancel)
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim form As RightWriterForm = RightWriterDemo.My.MyProject.Forms.RightWriterForm
        form.Show()
        WaitFor(Function() form.RightWriteBrowser.Document IsNot Nothing AndAlso form.ResultsBrowser.Document IsNot Nothing AndAlso form.RightWriterSP.Text = "Done")
        Return form
    End Function

    ''' <summary>
    ''' Keeps the window working until the condition holds; fails after 30 seconds.
    ''' </summary>
    Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(30)
        Do Until condition()
            Assert.True(DateTime.Now < giveUp, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Calls one of the form's private members.
    ''' </summary>
    Function CallPrivate(ByVal form As RightWriterForm, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim types As Type() = Array.ConvertAll(args, Function(arg) arg.GetType())
        Return GetType(RightWriterForm).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, types, Nothing).Invoke(form, args)
    End Function

    ''' <summary>
    ''' Pastes the text in, clicks Analyze and waits for the finished report.
    ''' </summary>
    Function Analyze(ByVal form As RightWriterForm, ByVal text As String) As String
        form.TextToAnalyzeRTB.Text = text
        form.AnalyzeButton.PerformClick()
        WaitFor(Function() form.AnalyzeButton.Enabled AndAlso form.RightWriterSP.Text = "Done")
        Return form.RightWriteBrowser.Document.Body.InnerHtml
    End Function
End Module

''' <summary>
''' Answers the program's dialogs (file dialogs, message boxes, the options and font dialogs) as
''' a person would, while the program waits in them.
''' </summary>
Module Dialogs
    ''' <summary>
    ''' Runs the action that opens a dialog and, while a dialog is open, takes the next answer
    ''' on it each time the timer ticks.
    ''' </summary>
    Sub AnswerDialogs(ByVal open As Action, ByVal ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim failure As Exception = Nothing
        Using timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick,
                Sub()
                    Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                    If dialog Is Nothing OrElse pending.Count = 0 Then Return
                    Try
                        pending.Dequeue()(dialog)
                    Catch ex As Exception
                        failure = ex
                        dialog.Close()
                    End Try
                End Sub
            timer.Start()
            open()
        End Using
        If failure IsNot Nothing Then Throw failure
        Assert.True(pending.Count = 0, "a dialog closed before its answers")
    End Sub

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
