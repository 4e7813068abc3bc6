' The Spell Check toolbar button: the main form opens SpellCheckForm on the input text, and the
' steps below click its buttons as a user would, one step each time a timer ticks.
Public Class SpellCheckTests
    ' Starts the program, runs Spell Check on text doing one step per tick on the open
    ' SpellCheckForm, and returns the input text afterwards.
    Private Shared Function SpellCheck(text As String, ParamArray steps() As Action(Of SpellCheckForm)) As String
        Dim main As RightWriterForm = StartProgram()
        Try
            main.TextToAnalyzeRTB.Text = text
            AnswerDialogs(Sub() main.SpellCheckButton.PerformClick(),
                          Array.ConvertAll(steps, Function(stepOn) New Action(Of Form)(Sub(f) stepOn(CType(f, SpellCheckForm)))))
            Return main.TextToAnalyzeRTB.Text
        Finally
            main.Dispose()
        End Try
    End Function

    ' Picks a suggestion from the list (it goes into the replacement box) and clicks Change.
    Private Shared Sub ChangeTo(form As SpellCheckForm, word As String)
        form.suggestionsComboBox.SelectedItem = word
        Assert.Equal(word, form.checkWordTextBox.Text)
        form.changeBtn.PerformClick()
    End Sub

    <Fact>
    Public Sub FindsBothErrorsAndDoneReturnsTheCorrectedText()
        Dim seen As New List(Of String)
        Dim offered As New List(Of Object())
        Dim record = Sub(f As SpellCheckForm)
                         seen.Add(f.lblMispelled.Text)
                         offered.Add(f.suggestionsComboBox.Items.Cast(Of Object)().ToArray())
                     End Sub
        Dim result = SpellCheck("Thiss letter will recieve a reply.",
            Sub(f) record(f),
            Sub(f) ChangeTo(f, "This"),
            Sub(f) record(f),
            Sub(f) ChangeTo(f, "receive"),
            Sub(f) f.doneBtn.PerformClick())
        Assert.Equal({"Thiss", "recieve"}, seen)
        Assert.Contains("This", offered(0))
        Assert.Contains("receive", offered(1))
        Assert.Equal("This letter will receive a reply.", result)
    End Sub

    <Fact>
    Public Sub IgnoreAllPassesEveryOccurrence()
        Dim seen As New List(Of String)
        Dim result = SpellCheck("A blorf met a blorf and a smal dog.",
            Sub(f) seen.Add(f.lblMispelled.Text),
            Sub(f) f.ignoreAllBtn.PerformClick(),
            Sub(f) seen.Add(f.lblMispelled.Text),
            Sub(f) f.closeBtn.PerformClick())
        Assert.Equal({"blorf", "smal"}, seen)
        Assert.Equal("A blorf met a blorf and a smal dog.", result)
    End Sub

    <Fact>
    Public Sub AddedWordIsNotFlaggedAfterARestart()
        Dim userFile = IO.Path.Combine(Application.StartupPath, "rightwriter.dic")
        Dim before = If(IO.File.Exists(userFile), IO.File.ReadAllText(userFile), Nothing)
        Try
            Dim seen As New List(Of String)
            ' At the end of the text after + Dict., the form closes itself as Done.
            SpellCheck("Our zorbleck is ready.",
                Sub(f) seen.Add(f.lblMispelled.Text),
                Sub(f) f.addToDictButton.PerformClick())
            Assert.Equal({"zorbleck"}, seen)
            ' The program started again loads the user's file with the dictionary.
            SpellCheck("Our zorbleck is ready.", Sub(f) seen.Add(f.lblMispelled.Text))
            Assert.Equal({"zorbleck", ""}, seen)
        Finally
            If before Is Nothing Then IO.File.Delete(userFile) Else IO.File.WriteAllText(userFile, before)
        End Try
    End Sub
End Class
