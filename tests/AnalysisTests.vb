Public Class AnalysisTests
    Private Const Sample As String = "We utilize the new tools in order to save time. This sentence repeats the the word and then keeps going with many more words so that it is far too long for anyone to read with ease at all today."

    <Fact>
    Public Sub AnalyzeMarksTheTextAndLinksTheSummary()
        Dim form As RightWriterForm = StartProgram()
        Try
            Dim report As String = Analyze(form, Sample)
            Assert.Same(form.HTMLPage, form.ReportTabControl.SelectedTab)
            Assert.Matches("<span style=""background-color:LightSkyBlue;""[^>]*TagToTip\('code\d+'\)[^>]*>utilize</span> the new", report)
            Assert.Matches("TagToTip\('code\d+'\)[^>]*> in order to</span> save", report)
            Assert.Contains("3. LONG SENTENCE: 30 WORDS (Style): ", report)
            Assert.Contains("5. REPEATED WORD * the (Grammar): ", report)
            Assert.Contains("12. REPLACE utilize BY use (Usage): ", report)
            Assert.Contains("href=""#ShowSummary""", report)
            Assert.True(form.AnalyzeButton.Enabled)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheSummaryLinkShowsTheFiguresOfTheText()
        Dim form As RightWriterForm = StartProgram()
        Try
            Analyze(form, Sample & vbLf & "Short words help. They read well.")
            form.RightWriteBrowser.Navigate(New Uri(form.RightWriteBrowser.Url, "#ShowSummary"))
            WaitFor(Function() form.ReportTabControl.SelectedTab Is form.SummaryPage)
            Dim summary As String = form.ResultsBrowser.Document.Body.InnerHtml
            Assert.Contains("<li>Total number of words : 46</li>", summary)
            Assert.Contains("<li>Number of sentences : 4</li>", summary)
            Assert.Contains("<li>Number of paragraphs : 2</li>", summary)
            Assert.Contains("<h2>JARGON INDEX: ", summary)
            Assert.Contains("** END OF SUMMARY **", summary)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub StopDuringARunLeavesTheControlsEnabledAndReady()
        Dim form As RightWriterForm = StartProgram()
        Try
            form.TextToAnalyzeRTB.Text = Sample
            form.AnalyzeButton.PerformClick()
            Assert.False(form.AnalyzeButton.Enabled)
            form.StopButton.PerformClick()
            Assert.True(form.AnalyzeButton.Enabled)
            Assert.False(form.StopButton.Enabled)
            Assert.Equal("Ready", form.RightWriterSP.Text)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DoSearch1TakesTheTextBetweenThePair()
        Dim form As RightWriterForm = StartProgram()
        Try
            Assert.Equal("utilize", form.DoSearch1("<<* 12. REPLACE utilize BY use *>>", "REPLACE-BY"))
            Assert.Equal("use", form.DoSearch1("<<* 12. REPLACE utilize BY use *>>", "BY-\*{1}>{1}"))
            Assert.Equal(String.Empty, form.DoSearch1("<<* 12. REPLACE utilize BY use *>>", "SHOULD-BE"))
            Assert.Equal(String.Empty, form.DoSearch1("X BY y REPLACE z", "REPLACE-BY"))
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub GetParaGraphCutsTheTextAtTheMarkers()
        Dim form As RightWriterForm = StartProgram()
        Try
            Dim text As String = "One.<<* 1. A *>> Two.<<* 2. B *>><<* 3. C *>> Three."
            Dim markers As Text.RegularExpressions.MatchCollection = form.DoSearch(text, "<<\*.*?\*>>")
            Assert.Equal(" Two.", CallPrivate(form, "GetParaGraph", text, markers(0)))
            Assert.Equal(String.Empty, CallPrivate(form, "GetParaGraph", text, markers(1)))
            Assert.Equal(" Three.", CallPrivate(form, "GetParaGraph", text, markers(2)))
            Assert.Equal(" Two.<<* 2. B *>>", CallPrivate(form, "GetParaGraph", text, markers(0), markers(2)))
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ExtractValueAndMakeGradeTextReadTheSummaryFigures()
        Dim form As RightWriterForm = StartProgram()
        Try
            Dim output As String = "READABILITY INDEX: 7.15" & vbCrLf & "The Fog Index for this document is : 10.34" & vbCrLf
            Assert.Equal("10.34", CallPrivate(form, "ExtractValue", output, "The Fog Index for this document is :.*"))
            Assert.Equal("7.15", CallPrivate(form, "ExtractValue", output, "READABILITY INDEX:.*"))
            Assert.Equal(String.Empty, CallPrivate(form, "ExtractValue", output, "JARGON INDEX:.*"))
            For Each grade As String In {"1st", "2nd", "3rd", "4th", "11th", "12th", "13th", "21st", "22nd", "23rd", "111th"}
                Assert.Equal(grade, CallPrivate(form, "MakeGradeText", CInt(Val(grade))))
            Next
        Finally
            form.Dispose()
        End Try
    End Sub
End Class
