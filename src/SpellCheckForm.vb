' Walks through the misspelled words of spellControl.Text (set by the main form's Spell Check
' button, with the main form's WordDictionary) and applies the corrections to it.
Public Class SpellCheckForm
    ''' <summary>
    ''' The Hunspell dictionary of each entry of cboLanguage, in the list's order.
    ''' </summary>
    Private ReadOnly languageFiles() As String = {"en_US.dic", "en_GB.dic", "en_AU.dic", "en_CA.dic", "en_ZA.dic", "es_ES.dic"}
    Private atEnd As Boolean

    Private Sub SpellCheckForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        cboLanguage.SelectedIndex = Array.IndexOf(languageFiles, spellControl.Dictionary.DictionaryFile)
        ShowNextWord()
    End Sub

    ''' <summary>
    ''' Shows the next misspelled word (the current one again if it still fails) and its suggestions.
    ''' </summary>
    Private Sub ShowNextWord()
        atEnd = Not spellControl.SpellCheck()
        lblMisspelled.Text = spellControl.CurrentWord
        suggestionsLabel.Text = "Suggestions"
        checkWordTextBox.Text = spellControl.CurrentWord
        ShowSuggestions(spellControl.CurrentWord)
        For Each button As Button In {changeBtn, changeAllBtn, ignoreBtn, ignoreAllBtn, addToDictButton}
            button.Enabled = Not atEnd
        Next
    End Sub

    ''' <summary>
    ''' Lists the suggestions for word; the first one goes into checkWordTextBox.
    ''' </summary>
    Private Sub ShowSuggestions(ByVal word As String)
        suggestionsComboBox.Items.Clear()
        suggestionsComboBox.Text = ""
        If word <> "" Then suggestionsComboBox.Items.AddRange(spellControl.Suggest(word).ToArray())
        If suggestionsComboBox.Items.Count > 0 Then suggestionsComboBox.SelectedIndex = 0
    End Sub

    Private Sub suggestionsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles suggestionsComboBox.SelectedIndexChanged
        If suggestionsComboBox.SelectedIndex >= 0 Then checkWordTextBox.Text = CStr(suggestionsComboBox.SelectedItem)
    End Sub

    Private Sub checkBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles checkBtn.Click
        Dim word As String = checkWordTextBox.Text
        Dim correct As Boolean = spellControl.Dictionary.Contains(word)
        suggestionsLabel.Text = If(correct, "Suggestions (""" & word & """ is correct)", "Suggestions")
        ShowSuggestions(If(correct, "", word))
    End Sub

    Private Sub changeBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles changeBtn.Click
        spellControl.ReplaceWord(checkWordTextBox.Text)
        ShowNextWord()
    End Sub

    Private Sub changeAllBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles changeAllBtn.Click
        spellControl.ReplaceAllWord(checkWordTextBox.Text)
        ShowNextWord()
    End Sub

    Private Sub ignoreBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ignoreBtn.Click
        spellControl.IgnoreWord()
        ShowNextWord()
    End Sub

    Private Sub ignoreAllBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ignoreAllBtn.Click
        spellControl.IgnoreAllWord()
        ShowNextWord()
    End Sub

    Private Sub addToDictButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles addToDictButton.Click
        spellControl.Dictionary.Add(spellControl.CurrentWord)
        ShowNextWord()
    End Sub

    Private Sub cboLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboLanguage.SelectedIndexChanged
        Dim file As String = languageFiles(cboLanguage.SelectedIndex)
        If file = spellControl.Dictionary.DictionaryFile Then Return
        spellControl.Dictionary.DictionaryFile = file
        spellControl.Dictionary.Initialize()
        ShowNextWord()
    End Sub

    Private Sub doneBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles doneBtn.Click
        Finish(DialogResult.OK)
    End Sub

    Private Sub closeBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles closeBtn.Click
        Finish(DialogResult.Cancel)
    End Sub

    ''' <summary>
    ''' Closes the form as Done once the end of the text is reached.
    ''' </summary>
    Private Sub autoDoneTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles autoDoneTimer.Tick
        If atEnd Then Finish(DialogResult.OK)
    End Sub

    Private Sub Finish(ByVal result As DialogResult)
        autoDoneTimer.Stop()
        DialogResult = result
    End Sub
End Class
