' The Spell Check toolbar button: the main form opens SpellCheckForm on the input text, and the
' steps below click its buttons as a user would, one step each time a timer ticks.
Public Class SpellCheckTests
    ''' <summary>
    ''' Starts the program, runs Spell Check on text doing one step per tick on the open
    ''' SpellCheckForm, and returns the input text afterwards.
    ''' </summary>
    Private Shared Function SpellCheck(ByVal text As String, ByVal ParamArray steps() As Action(Of SpellCheckForm)) As String
        Dim main As RightWriterForm = StartProgram()
        Try
            main.TextToAnalyzeRTB.Text = text
            AnswerDialogs(Sub() main.SpellCheckButton.PerformClick(),
                          Array.ConvertAll(steps, Function(stepOn) New Action(Of Form)(Sub(dialog) stepOn(CType(dialog, SpellCheckForm)))))
            Return main.TextToAnalyzeRTB.Text
        Finally
            main.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Picks a suggestion from the list (it goes into the replacement box) and clicks Change.
    ''' </summary>
    Private Shared Sub ChangeTo(ByVal form As SpellCheckForm, ByVal word As String)
        form.suggestionsComboBox.SelectedItem = word
        Assert.Equal(word, form.checkWordTextBox.Text)
        form.changeBtn.PerformClick()
    End Sub

    <Fact>
    Public Sub FindsBothErrorsAndDoneReturnsTheCorrectedText()
        Dim seen As New List(Of String)
        Dim offered As New List(Of Object())
        Dim record As Action(Of SpellCheckForm) = Sub(ByVal form As SpellCheckForm)
                                                             seen.Add(form.lblMisspelled.Text)
                                                             offered.Add(form.suggestionsComboBox.Items.Cast(Of Object)().ToArray())
                                                         End Sub
        Dim result As String = SpellCheck("Thiss letter will recieve a reply.",
            Sub(form) record(form),
            Sub(form) ChangeTo(form, "This"),
            Sub(form) record(form),
            Sub(form) ChangeTo(form, "receive"),
            Sub(form) form.doneBtn.PerformClick())
        Assert.Equal({"Thiss", "recieve"}, seen)
        Assert.Contains("This", offered(0))
        Assert.Contains("receive", offered(1))
        Assert.Equal("This letter will receive a reply.", result)
    End Sub

    <Fact>
    Public Sub IgnoreAllPassesEveryOccurrence()
        Dim seen As New List(Of String)
        Dim result As String = SpellCheck("A blorf met a blorf and a smal dog.",
            Sub(form) seen.Add(form.lblMisspelled.Text),
            Sub(form) form.ignoreAllBtn.PerformClick(),
            Sub(form) seen.Add(form.lblMisspelled.Text),
            Sub(form) form.closeBtn.PerformClick())
        Assert.Equal({"blorf", "smal"}, seen)
        Assert.Equal("A blorf met a blorf and a smal dog.", result)
    End Sub

    <Fact>
    Public Sub AddedWordIsNotFlaggedAfterARestart()
        Dim userFile As String = IO.Path.Combine(Application.StartupPath, "rightwriter.dic")
        Dim before As String = If(IO.File.Exists(userFile), IO.File.ReadAllText(userFile), Nothing)
        Try
            Dim seen As New List(Of String)
            ' At the end of the text after + Dict., the form closes itself as Done.
            SpellCheck("Our zorbleck is ready.",
                Sub(form) seen.Add(form.lblMisspelled.Text),
                Sub(form) form.addToDictButton.PerformClick())
            Assert.Equal({"zorbleck"}, seen)
            ' The program started again loads the user's file with the dictionary.
            SpellCheck("Our zorbleck is ready.", Sub(form) seen.Add(form.lblMisspelled.Text))
            Assert.Equal({"zorbleck", ""}, seen)
        Finally
            If before Is Nothing Then IO.File.Delete(userFile) Else IO.File.WriteAllText(userFile, before)
        End Try
    End Sub
End Class
