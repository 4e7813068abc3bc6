''' <summary>
''' Checks the ways files come into and out of the window. Opening a text file through the menu or
''' through a report link fills the input. A saved .rwa report opens back into both tabs after
''' Clear, directly or through a link. A file that fails to read as XML leaves the current report
''' alone and shows an error box. File dialogs are answered through AnswerDialogs with ChooseFile,
''' which types the path and presses Open or Save.
''' </summary>
Public Class FileTests
    ''' <summary>
    ''' One temp folder reused by every test, created again by the constructor before each test.
    ''' </summary>
    Private ReadOnly folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "rightwriter-tests")

    Public Sub New()
        IO.Directory.CreateDirectory(folder)
    End Sub

    <Fact>
    Public Sub OpenTextFileFillsTheInput()
        Dim textFile As String = IO.Path.Combine(folder, "letter.txt")
        IO.File.WriteAllText(textFile, "Dear reader, this text comes from a file.")
        Dim form As RightWriterForm = StartProgram()
        Try
            AnswerDialogs(Sub() form.OpenTextFileToolStripMenuItem.PerformClick(), Sub(dialog) ChooseFile(dialog, textFile))
            Assert.Equal("Dear reader, this text comes from a file.", form.TextToAnalyzeRTB.Text)
            Assert.Same(form.InputPage, form.ReportTabControl.SelectedTab)

            ' A link in the report to a text file whose name has a space loads it the same way.
            Dim linkedFile As String = IO.Path.Combine(folder, "my letter.txt")
            IO.File.WriteAllText(linkedFile, "This text comes from a link.")
            form.RightWriteBrowser.Navigate(New Uri(linkedFile).AbsoluteUri)
            ' This is checked right after Navigate with no wait, so the text is expected to load
            ' during the navigation call.
            Assert.Equal("This text comes from a link.", form.TextToAnalyzeRTB.Text)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ASavedReportOpensBackIntoBothTabsAfterClear()
        Dim reportFile As String = IO.Path.Combine(folder, "saved.rwa")
        ' Deleting any file left by an earlier run keeps the open step below from passing on old
        ' contents.
        IO.File.Delete(reportFile)
        Dim form As RightWriterForm = StartProgram()
        Try
            Analyze(form, "We utilize the new tools in order to save time.")
            ShowSummary(form)
            AnswerDialogs(Sub() form.SaveToolStripMenuItem.PerformClick(), Sub(dialog) ChooseFile(dialog, reportFile))
            ' The status bar is expected to show only the file name, not the full path.
            Assert.Equal("saved.rwa", form.StatusCurrentAnalysisReport.Text)

            form.ClearButton.PerformClick()
            Assert.Equal(String.Empty, form.TextToAnalyzeRTB.Text)
            Assert.Equal(String.Empty, form.RightWriteBrowser.Document.Body.InnerHtml)
            Assert.Equal(String.Empty, form.ResultsBrowser.Document.Body.InnerHtml)
            Assert.Equal(String.Empty, form.StatusCurrentAnalysisReport.Text)
            Assert.Same(form.InputPage, form.ReportTabControl.SelectedTab)

            AnswerDialogs(Sub() form.OpenAnalysisFileMenuItem.PerformClick(), Sub(dialog) ChooseFile(dialog, reportFile))
            ' The summary comes back with the 10 words of the analyzed sentence.
            WaitFor(Function() form.ResultsBrowser.Document IsNot Nothing AndAlso form.ResultsBrowser.Document.Body.InnerHtml.Contains("<li>Total number of words : 10</li>"))
            Assert.Contains(">utilize</span>", form.RightWriteBrowser.Document.Body.InnerHtml)
            Assert.Equal("saved.rwa", form.StatusCurrentAnalysisReport.Text)

            ' A link in the report to the saved report opens that report too.
            form.ClearButton.PerformClick()
            form.RightWriteBrowser.Navigate(New Uri(reportFile).AbsoluteUri)
            WaitFor(Function() form.ResultsBrowser.Document IsNot Nothing AndAlso form.ResultsBrowser.Document.Body.InnerHtml.Contains("<li>Total number of words : 10</li>"))
            Assert.Contains(">utilize</span>", form.RightWriteBrowser.Document.Body.InnerHtml)
            Assert.Equal("saved.rwa", form.StatusCurrentAnalysisReport.Text)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub OpeningAFileThatIsNotAReportSaysSoAndChangesNothing()
        Dim notReport As String = IO.Path.Combine(folder, "notes.rwa")
        ' Plain text that is not XML, so reading it as a report has to fail.
        IO.File.WriteAllText(notReport, "just some notes")
        Dim form As RightWriterForm = StartProgram()
        Try
            Analyze(form, "We utilize the new tools.")
            ShowSummary(form)
            Dim report As String = form.RightWriteBrowser.Document.Body.InnerHtml
            Dim summary As String = form.ResultsBrowser.Document.Body.InnerHtml
            Dim message As String = Nothing
            AnswerDialogs(Sub() form.OpenAnalysisFileMenuItem.PerformClick(), Sub(dialog) ChooseFile(dialog, notReport),
                          Sub(box)
                              message = DialogText(box)
                              box.Close()
                          End Sub)
            ' This is the start of the message that XmlSerializer gives when it cannot read a
            ' document.
            Assert.StartsWith("There is an error in XML document", message)
            Assert.Equal(report, form.RightWriteBrowser.Document.Body.InnerHtml)
            Assert.Equal(summary, form.ResultsBrowser.Document.Body.InnerHtml)
            ' No report was saved or opened in this form before, so the status text stays empty.
            Assert.Equal(String.Empty, form.StatusCurrentAnalysisReport.Text)
        Finally
            form.Dispose()
        End Try
    End Sub
End Class
