''' <summary>
''' Drives the main window through the helpers in Harness.vb. Each test starts the program, pastes
''' text or plants an engine output file, then reads the HTML out of the report and summary
''' browsers. The asserts fix the marker texts, the span and tooltip markup around each marked
''' phrase, the summary figures and grade wording, what Stop does during a run, and how
''' SearchBetween splits its pattern. Every test disposes its form in Finally, which also stops the
''' dialog watcher that StartProgram started. The tests share Data\test.out and test.htm, so the
''' assembly runs them one at a time.
''' </summary>
Public Class AnalysisTests
    ''' <summary>
    ''' The first sentence has 10 words and the second has 30, so the second is the one that gets
    ''' the long sentence marker; "the the" gives the repeated word marker and "utilize" gives the
    ''' replace marker.
    ''' </summary>
    Private Const Sample As String = "We utilize the new tools in order to save time. This sentence repeats the the word and then keeps going with many more words so that it is far too long for anyone to read with ease at all today."

    <Fact>
    Public Sub AnalyzeMarksTheTextAndLinksTheSummary()
        Dim form As RightWriterForm = StartProgram()
        Try
            Dim report As String = Analyze(form, Sample)
            Assert.Same(form.HTMLPage, form.ReportTabControl.SelectedTab)
            ' A marked phrase is expected to be wrapped in place in a span with a numbered tooltip
            ' id, with the words after it left as they were.
            Assert.Matches("<span style=""background-color:LightSkyBlue;""[^>]*TagToTip\('code\d+'\)[^>]*>utilize</span> the new", report)
            Assert.Matches("TagToTip\('code\d+'\)[^>]*> in order to</span> save", report)
            ' The report is expected to keep the marker's text without its angle brackets and add
            ' a category in parentheses.
            Assert.Contains("3. LONG SENTENCE: 30 WORDS (Style): ", report)
            Assert.Contains("5. REPEATED WORD * the (Grammar): ", report)
            Assert.Contains("12. REPLACE utilize BY use (Usage): ", report)
            Assert.Contains("href=""#ShowSummary""", report)

            ' The lone "i" is marked in place, though " i" also starts "is" before it.
            Assert.Matches("true that<span [^>]*TagToTip\('code\d+'\)[^>]*> i</span> like it\.", Analyze(form, "It is true that i like it."))
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheSummaryLinkShowsTheFiguresOfTheText()
        Dim form As RightWriterForm = StartProgram()
        Try
            ' The line feed starts a second paragraph. That gives 30 + 10 words from Sample plus 3
            ' + 3, so 46 words, 4 sentences and 2 paragraphs.
            Analyze(form, Sample & vbLf & "Short words help. They read well.")
            ShowSummary(form)
            Dim summary As String = form.ResultsBrowser.Document.Body.InnerHtml
            Assert.Contains("<li>Total number of words : 46</li>", summary)
            Assert.Contains("<li>Number of sentences : 4</li>", summary)
            Assert.Contains("<li>Number of paragraphs : 2</li>", summary)
            ' The engine gives Flesch-Kincaid 2.75 and Fog 5.47: grades 3, 5 and their average 4.
            Dim engineOutput As String = IO.File.ReadAllText(IO.Path.Combine("Data", "test.out"))
            ' Raw engine lines end in CRLF, so a line feed before the figure and a carriage return
            ' after it pin the whole line.
            Assert.Contains(vbLf & "READABILITY INDEX: 2.75" & vbCr, engineOutput)
            Assert.Contains(vbLf & "The Fog Index for this document is : 5.47" & vbCr, engineOutput)
            Assert.Contains("The Flesch-Kincaid Grade Level Index is : 2.75<br", summary)
            Assert.Contains("The Fog Index for this document is : 5.47<br", summary)
            Assert.Contains("The average reader will require a 4th grade level of education", summary)
            Assert.Contains("the reader of this document requires a 3rd grade reading level", summary)
            Assert.Contains("According to the Fog Index, the user requires a 5th grade reading level", summary)
            Assert.Contains("** END OF SUMMARY **", summary)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub StopDuringARunBuildsNoReport()
        Dim form As RightWriterForm = StartProgram()
        Try
            form.TextToAnalyzeRTB.Text = Sample
            form.AnalyzeButton.PerformClick()
            form.StopButton.PerformClick()
            ' The engine ends and the window goes on working, as after a report would be built.
            Dim waitUntil As DateTime = DateTime.Now.AddSeconds(3)
            ' Waiting at least three seconds after the engine exits gives a late report build time
            ' to show up before the checks below.
            WaitFor(Function() form.ExecuteShell.HasExited AndAlso DateTime.Now > waitUntil)
            Dim report As String = form.RightWriteBrowser.Document.Body.InnerHtml
            Assert.DoesNotContain("#ShowSummary", report)
            Assert.DoesNotContain("<span", report)
            Assert.True(form.AnalyzeButton.Enabled)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ACodeThatAsksForACommaAfterAWordMarksTheWord()
        Dim form As RightWriterForm = StartProgram()
        Try
            ' A hand-made engine output with a rule 10 comma marker, in the engine's CRLF and
            ' summary header layout.
            IO.File.WriteAllText(IO.Path.Combine("Data", "test.out"), "Add a comma. However we left.<<* 10. PUT A COMMA AFTER However? *>>" & vbCrLf & "<<** SUMMARY **>>" & vbCrLf)
            ' The test expects that navigating to test.htm builds the report from the test.out
            ' just written, with no engine run.
            form.RightWriteBrowser.Navigate(IO.Path.Combine(Application.StartupPath, "test.htm"))
            WaitFor(Function() form.RightWriteBrowser.Document IsNot Nothing AndAlso form.RightWriteBrowser.Document.Body.InnerHtml.Contains("#ShowSummary"))
            ' The marker names "However" with a trailing question mark; only the word itself is
            ' expected in the span.
            Assert.Matches("comma\. <span [^>]*>However</span> we left", form.RightWriteBrowser.Document.Body.InnerHtml)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub SearchBetweenTakesTheTextBetweenThePair()
        Dim form As RightWriterForm = StartProgram()
        Try
            Assert.Equal("utilize", form.SearchBetween("<<* 12. REPLACE utilize BY use *>>", "REPLACE-BY"))
            ' The part after the hyphen works as a regular expression here, so the escaped "*>"
            ' ends the match.
            Assert.Equal("use", form.SearchBetween("<<* 12. REPLACE utilize BY use *>>", "BY-\*{1}>{1}"))
            ' A left delimiter that is not in the text gives an empty string.
            Assert.Equal(String.Empty, form.SearchBetween("<<* 12. REPLACE utilize BY use *>>", "SHOULD-BE"))
            ' Delimiters that appear only in the wrong order also give an empty string.
            Assert.Equal(String.Empty, form.SearchBetween("X BY y REPLACE z", "REPLACE-BY"))
        Finally
            form.Dispose()
        End Try
    End Sub
End Class
