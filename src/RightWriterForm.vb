' Hands the text in the input box to an external analysis program and turns the marked-up output
' into an HTML report with coloured highlights and hover tooltips. Analyze writes the input to
' Data\test.txt and starts Data\right.exe. When the process exits, GenerateHtml loads test.htm
' into the report browser. The DocumentCompleted handler then reads Data\test.out, cuts it at each
' <<* ... *>> marker, appends the paragraphs and wraps each flagged phrase, and adds one tooltip
' entry per marker. Rule kinds and explanations come from the Codes table read in Load. The shared
' flags CanceledProcessing and openFile steer that handler: one stops a run, the other makes it
' restore a saved .rwa report instead.
Option Explicit On
Option Strict On

Imports System.Text.RegularExpressions
Imports System.Security.Permissions
Imports NetSpell.SpellChecker
Imports NetSpell.SpellChecker.Dictionary
Imports NetSpell.SpellChecker.Analysis
Imports System.Media
Imports System.IO
Imports System.ComponentModel


Partial Public Class RightWriterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data folder under the application folder. It holds test.txt, test.out and right.exe, is the
    ''' engine's working folder and is the folder the output watcher observes.
    ''' </summary>
    Private ReadOnly DataPath As String
    ''' <summary>
    ''' Rule table file beside the executable, read once in Load into xmlds.
    ''' </summary>
    Private ReadOnly xmlDataFile As String
    ''' <summary>
    ''' The pattern is lazy, so two markers on one line stay separate matches. It runs without
    ''' Singleline, so no marker spans a line break.
    ''' </summary>
    Private ReadOnly AllCodesPattern As String
    ''' <summary>
    ''' Set by Paste and cleared at the start of every report load.
    ''' </summary>
    Private userpasted As Boolean
    ''' <summary>
    ''' Guards the Exited handler so one analysis run builds its report once. Analyze_Click clears
    ''' it before each run.
    ''' </summary>
    Private entered_execute_exited As Boolean
    ''' <summary>
    ''' Set by Stop and cleared by Analyze. It is polled between markers while the report is built,
    ''' and checked when the engine exits.
    ''' </summary>
    Private CanceledProcessing As Boolean
    ''' <summary>
    ''' Rules loaded from the XML file. xmlbs views its Codes table, and FindCode searches that view
    ''' by the Number column.
    ''' </summary>
    Private xmlds As DataSet
    Private xmlbs As BindingSource
    ''' <summary>
    ''' The saved report being shown. It is Nothing after ClearScreen.
    ''' </summary>
    Private CurAnalysisFile As AnalysisFile
    ''' <summary>
    ''' Set once closing starts, so that UpdateStatus stops touching controls and pumping messages.
    ''' </summary>
    Private isformClosing As Boolean
    ''' <summary>
    ''' True only after a report has been fully built from engine output.
    ''' </summary>
    Private isAnalyzed As Boolean
    ''' <summary>
    ''' Makes DocumentCompleted restore CurAnalysisFile and makes Exited skip its run guard. Only
    ''' ClearScreen sets it back to False, so an analysis started while a saved report is open shows
    ''' that report again.
    ''' </summary>
    Private openFile As Boolean

    Friend WithEvents AnalyzeButton As System.Windows.Forms.Button
    Friend WithEvents RightWriterSP As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ExecuteShell As System.Diagnostics.Process
    Friend WithEvents RightWriterMainMenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents RightWriterMainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PasteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AnalyzeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ClearToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenTextFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteButton As System.Windows.Forms.Button
    Friend WithEvents StatusProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ReportTabControl As System.Windows.Forms.TabControl
    Friend WithEvents InputPage As System.Windows.Forms.TabPage
    Friend WithEvents TextToAnalyzeRTB As System.Windows.Forms.RichTextBox
    Friend WithEvents HTMLPage As System.Windows.Forms.TabPage
    Friend WithEvents RightWriteBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents OutPutFileWatcher As System.IO.FileSystemWatcher
    Friend WithEvents MaximizeMeButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AnalysisStyle As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents WordDictionary As NetSpell.SpellChecker.Dictionary.WordDictionary

    Public Sub New()
        InitializeComponent()
        ' ReadOnly fields can be assigned only here, so the paths are fixed for the form's
        ' lifetime.
        DataPath = Path.Combine(Application.StartupPath, "Data")
        xmlDataFile = Path.Combine(Application.StartupPath, "RightWriterCodes.xml")
        ' One analyzer marker, such as "<<* 12. REPLACE utilize BY use *>>" or "<<** SUMMARY **>>".
        AllCodesPattern = "<<\*.*?\*>>"
        SummaryTemplate = Path.Combine(Application.StartupPath, "summary.htm")
        ' The watcher must watch the folder the engine writes test.out into. It starts raising
        ' events only when Analyze_Click enables it.
        OutPutFileWatcher.Path = DataPath
    End Sub

    Private Sub RightWriteBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs) Handles RightWriteBrowser.DocumentCompleted
        ' Runs whenever a page finishes loading in the report browser, and GenerateHtml triggers
        ' that by navigating to test.htm. One branch restores a saved report. The other appends
        ' the engine's output to the template body paragraph by paragraph.
        Try
            Dim scriptElement As HtmlElement
            Dim codeMatches As MatchCollection
            Dim outputText As String
            Dim paraCount As Integer
            Dim lastPara As String
            Dim tipCount As Integer
            Dim summaryLink As HtmlElement
            Dim curPara As String
            Dim paraElement As HtmlElement
            Dim lastMatch As Match
            Dim emptyPara As Boolean
            Dim codesList As List(Of String)
            Dim footer As HtmlElement
            Dim codedText As String
            Dim urlMatches As MatchCollection
            Dim searchResult As String
            Dim position As Integer
            Dim punctMatches As MatchCollection
            Dim surrounding As String

            ' Both flags are reset whichever branch runs. isAnalyzed is set again only at the very
            ' end of a complete build.
            isAnalyzed = False
            userpasted = False
            ' The font comes from settings on every load, so a font picked with SetReportFont
            ' applies from the next report onward.
            RightWriteBrowser.Document.Body.Style = "font-family:" & My.Settings.BodyFont.Name & "; font-size:" & CStr(My.Settings.BodyFont.Size) & "pt;"""
            RightWriteBrowser.Document.Body.SetAttribute("background", "bg.png")

            If openFile Then
                ' Replacing the body drops anything appended earlier. The three tooltip scripts
                ' are therefore appended again after the saved HTML, whose spans call script
                ' functions on hover.
                RightWriteBrowser.Document.Body.InnerHtml = CurAnalysisFile.Analysis
                scriptElement = AppendText("", "SCRIPT", String.Empty, String.Empty)
                scriptElement.SetAttribute("src", "wz_tooltip.js")
                scriptElement.SetAttribute("type", "text/javascript")
                scriptElement = AppendText("", "SCRIPT", String.Empty, String.Empty)
                scriptElement.SetAttribute("src", "tip_balloon.js")
                scriptElement.SetAttribute("type", "text/javascript")
                scriptElement = AppendText("", "SCRIPT", String.Empty, String.Empty)
                scriptElement.SetAttribute("src", "tip_centerwindow.js")
                scriptElement.SetAttribute("type", "text/javascript")
                RightWriteBrowser.Document.Title = Application.ProductName
                ' Calls the Navigating handler directly, with the same #ShowSummary target that
                ' the report's summary link uses.
                RightWriteBrowser_Navigating(sender, New WebBrowserNavigatingEventArgs(New Uri("http://summary.htm#ShowSummary"), ""))
            Else
                UpdateStatus("Generating Html Report...(please wait)")
                scriptElement = AppendText("", "SCRIPT", String.Empty, String.Empty)
                scriptElement.SetAttribute("src", "wz_tooltip.js")
                scriptElement.SetAttribute("type", "text/javascript")
                scriptElement = AppendText("", "SCRIPT", String.Empty, String.Empty)
                scriptElement.SetAttribute("src", "tip_balloon.js")
                scriptElement.SetAttribute("type", "text/javascript")
                scriptElement = AppendText("", "SCRIPT", String.Empty, String.Empty)
                scriptElement.SetAttribute("src", "tip_centerwindow.js")
                scriptElement.SetAttribute("type", "text/javascript")
                RightWriteBrowser.Document.Title = Application.ProductName
                ' In demo mode the result is empty, and after an IO error it is the error message.
                ' Neither normally holds a marker, so the block below is skipped, the body keeps
                ' only the scripts and isAnalyzed stays False.
                outputText = ReadTestFile()
                StatusProgressBar.Minimum = 0
                ' Maximum is the output's length and Value is set to each marker's start index,
                ' which is always below it, so the bar tracks position in the output.
                StatusProgressBar.Maximum = outputText.Length
                StatusProgressBar.Style = ProgressBarStyle.Continuous
                UpdateStatus("Generating html Report...")
                paraCount = 0
                tipCount = 0
                ReportTabControl.SelectedTab = HTMLPage
                codeMatches = DoSearch(outputText, AllCodesPattern)
                lastPara = String.Empty

                If codeMatches.Count > 0 Then
                    ' A marker annotates the text before it. For "A<<*1*>>B" the first paragraph
                    ' is "A", and "B" is the text after the first marker.
                    curPara = outputText.Substring(0, codeMatches(0).Index)
                    ' paraElement stays Nothing until a non-empty paragraph is appended, and later
                    ' holds the latest one.
                    paraElement = Nothing
                    emptyPara = False
                    lastMatch = Nothing
                    codesList = New List(Of String)

                    For Each codeMatch As Match In codeMatches
                        ' A Return here still runs the Finally block below, which re-enables
                        ' controls and leaves "Done" in the status bar.
                        If CanceledProcessing Then
                            UpdateStatus("Ready")
                            Return
                        End If
                        Try
                            UpdateStatus("looking at " & codeMatch.Value)
                            ' The SUMMARY marker ends the report body. curPara still holds the
                            ' text between the previous marker and this one, and the code after
                            ' the loop appends it.
                            If codeMatch.Value.Contains("SUMMARY") Then
                                Exit For
                            End If

                            ' An exactly empty string means this marker directly follows the
                            ' previous one. paraElement still refers to the previous paragraph, so
                            ' this marker's phrase is looked for there. Whitespace alone between
                            ' markers is not empty and starts a new, empty paragraph.
                            If curPara = String.Empty Then
                                emptyPara = True
                            Else
                                paraCount += 1
                                ' Paragraphs get ids para1, para2 and so on, in order. AppendText
                                ' sets InnerText, so the trimmed text is HTML-escaped.
                                paraElement = AppendText(curPara.Trim(), "P", "para" & CStr(paraCount), GetCodeStyle("paragraph"))
                                emptyPara = False
                                If My.Settings.RecognizeURLs Then
                                    urlMatches = DoSearch(paraElement.InnerHtml, "www\.[a-z].*\.\S{3}")
                                    If urlMatches.Count > 0 Then
                                        For Each urlMatch As Match In urlMatches
                                            paraElement.InnerHtml = paraElement.InnerHtml.Replace(urlMatch.Value, "<a href=""http://" & urlMatch.Value & """>" & urlMatch.Value & "</a>")
                                        Next
                                    End If
                                End If
                                codesList = New List(Of String)
                            End If

                            ' The first alternative is greedy between whitespace, so it yields the
                            ' marker body from its first to its last space. For "<<* 12. REPLACE
                            ' utilize BY use *>>" that is " 12. REPLACE utilize BY use ". With no
                            ' whitespace, indexing (0) throws, and the per-marker Catch reports
                            ' it.
                            codedText = DoSearch(codeMatch.Value, "\s.*\s|\s..\s+.*\s|\s.*\s|\s..\s+.*\s.")(0).Value
                            ' Colon markers take the text after the first colon, up to the next
                            ' colon or asterisk. "<<* 7. CHECK: word *>>" gives " word ".
                            If codedText.Contains(":") And Not (codedText.Contains("REPLACE BY") Or codedText.Contains("LONG SENTENCE") Or codedText.Contains("SPLIT INTO")) Then
                                codedText = codeMatch.Value.Split(":"c)(1).Split("*"c)(0)
                            ElseIf Not (codedText.Contains("IS SENTENCE TOO DIFFICULT?") Or codedText.Contains("DO SUBJECT AND VERB AGREE IN NUMBER?") Or codedText.Contains("REPLACE BY") Or codedText.Contains("LONG SENTENCE") Or codedText.Contains("SPLIT INTO") Or codedText.Contains("IS THIS AMBIGUOUS?") Or codedText.Contains("IS THIS A COMPLETE SENTENCE?") Or codedText.Contains("IS SENTENCE TOO NEGATIVE?") Or codedText.Contains("CAN SIMPLER TERMS BE USED?") Or codedText.Contains("REPEATED WORD *")) Then
                                ' "<<* 12. REPLACE utilize BY use *>>" ends REPLACE at index 15
                                ' and has BY at index 24. The nine characters between are "
                                ' utilize ", which trims to "utilize".
                                searchResult = SearchBetween(codeMatch.Value, "REPLACE-BY")
                                If searchResult = String.Empty Then
                                    searchResult = SearchBetween(codeMatch.Value, "SHOULD-BE")
                                    If searchResult = String.Empty Then
                                        searchResult = SearchBetween(codeMatch.Value, "AFTER-\?")
                                        If searchResult = String.Empty Then
                                            ' Reaching this try means REPLACE is absent, so the
                                            ' phrase is the text between BY and the marker's
                                            ' closing "*>".
                                            searchResult = SearchBetween(codeMatch.Value, "BY-\*{1}>{1}")
                                            If searchResult = String.Empty Then
                                                searchResult = SearchBetween(codeMatch.Value, "\?{1}-\*{1}>{1}")
                                                If searchResult = String.Empty Then
                                                    searchResult = SearchBetween(codeMatch.Value, "IS-BEING")
                                                    If searchResult = String.Empty Then
                                                        searchResult = SearchBetween(codeMatch.Value, "IS-CORRECT")
                                                        If searchResult = String.Empty Then
                                                            searchResult = SearchBetween(codeMatch.Value, "WITH-\*{1}>{1}")
                                                            ' Only the WITH result has its quotes stripped. If
                                                            ' every try is empty, codedText ends empty, and the
                                                            ' marker gets a tooltip but no highlight.
                                                            If searchResult <> String.Empty And searchResult.Contains("""") Then
                                                                searchResult = searchResult.Trim(""""c)
                                                                codedText = searchResult
                                                            Else
                                                                codedText = searchResult
                                                            End If
                                                        Else
                                                            codedText = searchResult
                                                        End If
                                                    Else
                                                        codedText = searchResult
                                                    End If
                                                Else
                                                    codedText = searchResult
                                                End If
                                            Else
                                                codedText = searchResult
                                            End If
                                        Else
                                            codedText = searchResult
                                        End If
                                    Else
                                        codedText = searchResult
                                    End If
                                Else
                                    codedText = searchResult
                                End If
                            Else
                                ' The listed questions concern a whole sentence, so there is
                                ' nothing to highlight and only the tooltip is added.
                                codedText = String.Empty
                            End If

                            If CanceledProcessing Then
                                UpdateStatus("Ready")
                                Return
                            End If

                            ' The phrase is searched in the paragraph's HTML, not its plain text,
                            ' so it must appear there character for character.
                            If codedText <> String.Empty And codedText.Trim() <> String.Empty Then
                                position = paraElement.InnerHtml.IndexOf(codedText)
                                If position < 0 Then position = paraElement.InnerHtml.IndexOf(" " & codedText.Trim())
                                If position >= 0 Then
                                    ' A match found by either of the first two tries is stored
                                    ' with a single leading space. The check on the marker's line
                                    ' trims it again if that form is not at the position found.
                                    codedText = " " & codedText.Trim()
                                ElseIf position < 0 Then
                                    ' Last try: the trimmed phrase. It is accepted only when it
                                    ' does not start the paragraph and punctuation or an angle
                                    ' bracket falls in a window that starts one character before
                                    ' it. For codedText " word " in "see (word).", the phrase is
                                    ' at index 5 and the window is "(word).", so it is accepted
                                    ' and the phrase becomes "word".
                                    position = paraElement.InnerHtml.IndexOf(codedText.Trim())
                                    If position > 0 AndAlso position + codedText.Length <= paraElement.InnerHtml.Length Then
                                        surrounding = paraElement.InnerHtml.Substring(position - 1, codedText.Length + 1)
                                        punctMatches = DoSearch(surrounding, "[<>]|[()]|[.]|[,]|[{}]|[?]|[\/]|[""]|[']|[;]|[:]")
                                        If position >= 0 And punctMatches.Count > 0 Then
                                            codedText = codedText.Trim()
                                        Else
                                            position = -1
                                        End If
                                    Else
                                        position = -1
                                    End If
                                End If

                                ' Phrase not found: the marker is listed with its tooltip, as with
                                ' an empty phrase.
                                If position < 0 Then
                                    Dim hiddenDiv As HtmlElement = RightWriteBrowser.Document.CreateElement("DIV")
                                    hiddenDiv.Style = "display:none"
                                    ' The hidden span's id uses the marker's start index in the
                                    ' output, so it is unique across the report. The hover code on
                                    ' both spans refers to that id.
                                    Dim hiddenSpan As HtmlElement = MakeHiddenSpan(codeMatch.Value, codeMatch.Index)
                                    hiddenDiv.InnerHtml = hiddenSpan.OuterHtml
                                    RightWriteBrowser.Document.Body.AppendChild(hiddenDiv)
                                    tipCount += 1
                                    ' Tip entries get ids ttip1, ttip2 and so on, in marker order,
                                    ' coloured by the rule's kind.
                                    Dim tipDiv As HtmlElement = AppendText("", "DIV", "ttip" & CStr(tipCount), GetCodeStyle(GetCode(codeMatch.Value)))
                                    tipDiv.InnerHtml = MakeSpan(codeMatch.Value, ClarifyCode(CleanUpCodedLine(codeMatch.Value), GetCode(codeMatch.Value)), hiddenSpan.Id)
                                Else
                                    Dim hiddenDiv As HtmlElement = RightWriteBrowser.Document.CreateElement("DIV")
                                    hiddenDiv.Style = "display:none"
                                    Dim hiddenSpan As HtmlElement = MakeHiddenSpan(codeMatch.Value, codeMatch.Index)
                                    hiddenDiv.InnerHtml = hiddenSpan.OuterHtml
                                    RightWriteBrowser.Document.Body.AppendChild(hiddenDiv)
                                    If paraElement.InnerHtml.IndexOf(codedText, position) <> position Then codedText = codedText.Trim()
                                    ' The length is taken after the final trim, so Remove deletes
                                    ' exactly the characters that were located before the span is
                                    ' inserted at that spot.
                                    Dim spanLength As Integer = codedText.Length
                                    Dim spanHtml As String = MakeSpan(codeMatch.Value, codedText, hiddenSpan.Id)
                                    paraElement.InnerHtml = paraElement.InnerHtml.Remove(position, spanLength)
                                    paraElement.InnerHtml = paraElement.InnerHtml.Insert(position, spanHtml)
                                    tipCount += 1
                                    Dim tipDiv As HtmlElement = AppendText("", "DIV", "ttip" & CStr(tipCount), GetCodeStyle(GetCode(codeMatch.Value)))
                                    tipDiv.InnerHtml = MakeSpan(codeMatch.Value, ClarifyCode(CleanUpCodedLine(codeMatch.Value), GetCode(codeMatch.Value)), hiddenSpan.Id)
                                End If
                            Else
                                ' Empty phrase: hidden tooltip span and tip entry only, with the
                                ' paragraph left unchanged.
                                Dim hiddenDiv As HtmlElement = RightWriteBrowser.Document.CreateElement("DIV")
                                hiddenDiv.Style = "display:none"
                                Dim hiddenSpan As HtmlElement = MakeHiddenSpan(codeMatch.Value, codeMatch.Index)
                                hiddenDiv.InnerHtml = hiddenSpan.OuterHtml
                                RightWriteBrowser.Document.Body.AppendChild(hiddenDiv)
                                tipCount += 1
                                Dim tipDiv As HtmlElement = AppendText("", "DIV", "ttip" & CStr(tipCount), GetCodeStyle(GetCode(codeMatch.Value)))
                                tipDiv.InnerHtml = MakeSpan(codeMatch.Value, ClarifyCode(CleanUpCodedLine(codeMatch.Value), GetCode(codeMatch.Value)), hiddenSpan.Id)
                            End If

                            lastPara = curPara
                            ' GetParagraph yields the text following this code. An empty result
                            ' means the next code belongs to the current paragraph, so no
                            ' paragraph break is added.
                            curPara = GetParagraph(outputText, codeMatch)
                            ' A separator paragraph is added only when more text follows, so
                            ' consecutive markers keep their tip entries together under one
                            ' paragraph.
                            If curPara <> String.Empty Then AppendText(vbCrLf, "P", String.Empty, String.Empty)
                            StatusProgressBar.Value = codeMatch.Index
                            lastMatch = codeMatch
                            If CanceledProcessing Then
                                UpdateStatus("Ready")
                                Return
                            End If
                            ' Keeps the paragraph being worked on in view. DoEvents lets a Stop
                            ' click run and set the flag that the next check reads.
                            paraElement.ScrollIntoView(True)
                            Application.DoEvents()
                            UpdateStatus("Getting next match...")
                        Catch matchEx As Exception
                            UpdateStatus(matchEx.Message)
                        End Try
                    Next

                    ' Trailing text after the last processed marker, or before SUMMARY, is
                    ' appended as one more paragraph. An empty string appends nothing.
                    If curPara = String.Empty Then
                        curPara = lastPara
                    Else
                        paraCount += 1
                        AppendText(curPara, "DIV", "para" & CStr(paraCount), GetCodeStyle("paragraph"))
                    End If
                    ' The link targets the same #ShowSummary address that the restore branch
                    ' passes to the Navigating handler.
                    summaryLink = AppendText("See summary page for analysis summary", "a", String.Empty, String.Empty)
                    summaryLink.SetAttribute("href", "#ShowSummary")
                    summaryLink.ScrollIntoView(True)
                    ' The appended SPAN is then replaced in place by a horizontal rule through its
                    ' OuterHtml.
                    AppendText(vbCrLf, String.Empty, String.Empty, String.Empty).OuterHtml = "<hr />"
                    footer = AppendText(String.Empty, "P", String.Empty, String.Empty)
                    ' The footer names today's date as "MMM dd yyyy" and the style label that
                    ' SetAnalysisStyle chose.
                    footer.OuterHtml = "Right<em>Writer</em> Analysis Completed " & Format(DateTime.Today, "MMM dd yyyy") & " using " & AnalysisStyle.Text & " Analysis Method"
                    AppendText(vbCrLf, "P", String.Empty, String.Empty)
                    AppendText(My.Settings.DisclaimerText, "P", String.Empty, GetCodeStyle("disclaimer"))
                    RightWriteBrowser.Document.GetElementById("para1").ScrollIntoView(True)
                    isAnalyzed = True
                End If
            End If
        Catch ex As Exception
            ' Errors outside the per-marker Catch, such as a missing element, end the build with a
            ' message box.
            MessageBox.Show(ex.Message)
        Finally
            ' Runs on every exit, including the cancel Returns, so the form is never left disabled
            ' after a report load.
            EnableControls(True)
            SetWaitCursor(False)
            UpdateStatus("Done")
        End Try
    End Sub

    Private Sub UpdateStatus(ByVal message As String)
        ' Update repaints the label immediately, and DoEvents handles pending input. That is how
        ' Stop clicks reach the form during long work, but any other queued handler can also run
        ' in the middle of the caller.
        If Not isformClosing Then
            RightWriterSP.Text = message
            Me.Update()
            Application.DoEvents()
        End If
    End Sub

    Private Sub RightWriterForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Deletes the previous run's input and output first, so a stale test.out is not read.
        CleanFiles()
        TextToAnalyzeRTB.ScrollBars = RichTextBoxScrollBars.ForcedBoth
        Me.Refresh()
        TextToAnalyzeRTB.Update()
        Me.Update()
        xmlds = New DataSet()
        xmlds.ReadXml(xmlDataFile)
        ' The BindingSource over the Codes table is what FindCode searches. Report building
        ' depends on Load having set it.
        xmlbs = New BindingSource(xmlds, "Codes")
        TextToAnalyzeRTB.AllowDrop = True
        ReportTabControl.SelectedTab = InputPage
        Application.DoEvents()
        SetAnalysisStyle()
        WordDictionary.DictionaryFolder = Application.StartupPath
        WordDictionary.Initialize()
        ' In demo mode the report-open dialog appears at start-up, because ReadTestFile returns no
        ' output in that mode.
        If My.Settings.DemoVersion Then OpenAnalysisFile_Click(sender, e)
        ' Relative names used later, such as htmltext.txt, resolve to the application folder from
        ' here on.
        Directory.SetCurrentDirectory(Application.StartupPath)
    End Sub

    Private Sub SetAnalysisStyle()
        ' General wins over Fiction when both are set, and Technical is the fallback. The label
        ' text ends up in each report's footer.
        If My.Settings.GeneralStyleChecked Then
            AnalysisStyle.Text = "General/Business"
        ElseIf My.Settings.FictionIsChecked Then
            AnalysisStyle.Text = "Fiction"
        Else
            AnalysisStyle.Text = "Technical"
        End If
    End Sub

    Private Function isReanalyze() As Boolean
        ' True only when the input box has text, no test.txt is waiting in Data, and Data holds
        ' test.htm. The And operator evaluates all three checks.
        Return TextToAnalyzeRTB.Text <> String.Empty And Not My.Computer.FileSystem.FileExists(DataPath & "\test.txt") And My.Computer.FileSystem.FileExists(DataPath & "\test.htm")
    End Function

    Public Sub SetWaitCursor(ByVal wait As Boolean)
        If wait Then
            ' Only the form's direct child controls are changed, not controls nested inside them.
            For Each ctl As Control In Me.Controls
                ctl.Cursor = Cursors.WaitCursor
            Next
        Else
            For Each ctl As Control In Me.Controls
                ctl.Cursor = Cursors.Default
            Next
        End If
        ' Stop keeps the normal cursor so it still looks clickable while the others show busy.
        StopButton.Cursor = Cursors.Default
        Application.DoEvents()
    End Sub

    Public Sub EnableControls(ByVal enabled As Boolean)
        PasteButton.Enabled = enabled
        AnalyzeButton.Enabled = enabled
        ClearButton.Enabled = enabled
        ReportTabControl.Enabled = enabled
        ' Stop and the progress bar are the inverse of the other controls: usable and visible only
        ' while work runs.
        StopButton.Enabled = Not enabled
        RightWriterMainMenuStrip.Enabled = enabled
        OpenTextFile.Enabled = enabled
        OpenToolStripButton.Enabled = enabled
        PasteToolStripButton.Enabled = enabled
        AnalyzeToolStripButton.Enabled = enabled
        ClearToolStripButton.Enabled = enabled
        StatusProgressBar.Visible = Not enabled
    End Sub

    Public Function DoSearch(ByVal stringtotest As String, ByVal pattern As String) As MatchCollection
        Dim matches As MatchCollection
        Try
            ' On an invalid pattern this returns Nothing rather than an empty collection. Callers
            ' that index (0) directly depend on a valid pattern and at least one match.
            matches = Regex.Matches(stringtotest, pattern, RegexOptions.None)
        Catch ex As Exception
            Console.WriteLine("Nothing returned from DoSearch()")
            matches = Nothing
        End Try
        Return matches
    End Function

    Public Function SearchBetween(ByVal stringtotest As String, ByVal pattern As String) As String
        Dim length As Integer
        Dim start As Integer = -1
        length = -1
        Dim firstMatch, secondMatch As Match
        Try
            ' The pattern holds two regexes joined by "-", and only the first match of each
            ' counts. A regex that needs a literal hyphen cannot be used here.
            firstMatch = Me.DoSearch(stringtotest, pattern.Split("-"c)(0))(0)
            secondMatch = Me.DoSearch(stringtotest, pattern.Split("-"c)(1))(0)
            start = firstMatch.Index + firstMatch.Length
            ' A negative length, when the second match starts before the first ends, or a missing
            ' match, which makes (0) throw, gives an empty result.
            length = secondMatch.Index - start
        Catch ex As ArgumentOutOfRangeException
        End Try
        If length < 0 Or start < 0 Then
            Return String.Empty
        Else
            Return stringtotest.Substring(start, length).Trim()
        End If
    End Function

    Private Sub StopButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopButton.Click
        ' Only sets the flag. The report loop and the Exited handler react to it, and the engine
        ' process is not stopped here.
        CanceledProcessing = True
        UpdateStatus("Canceling Operation...(please wait)")
        EnableControls(True)
        SetWaitCursor(False)
        ' Pumps events for 1.5 seconds, so the report loop has time to see the flag and return.
        Wait(1500)
        UpdateStatus("Ready")
    End Sub

    Public Sub WriteTextFile(ByVal inputtext As String)
        ' The StreamWriter overwrites Data\test.txt on each run. The engine reads this file.
        Dim writer As New StreamWriter(DataPath & "\test.txt")
        writer.Write(inputtext)
        writer.Flush()
        writer.Close()
    End Sub

    Private Sub OpenToolStripButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles OpenToolStripButton.MouseUp
        ' The menu point sits below the click by the tool strip's height and is turned into screen
        ' coordinates before the menu is shown.
        Dim menuPoint As New Point(e.X, e.Y + RightWriterMainToolStrip.Height)
        User32DllCalls.ClientToScreen(Me.FindForm().Handle, menuPoint)
        ShowOpenFileContextMenu(menuPoint)
    End Sub

    Public Sub DoShutdown()
        MessageBox.Show("DoShutDown")
        Application.DoEvents()
        Wait(1000)
        For Each dataFile As String In My.Computer.FileSystem.GetFiles(DataPath & "\Data")
            Try
                ' Each file is deleted on its own. An IOException on one file is reported, and the
                ' loop moves on to the rest.
                If My.Computer.FileSystem.FileExists(dataFile) Then My.Computer.FileSystem.DeleteFile(dataFile)
            Catch ex As IOException
                MessageBox.Show(ex.Message & vbCrLf & ex.TargetSite.Module.Name, ex.Source)
            End Try
        Next
        End
        Application.ExitThread()
    End Sub

    Private Sub ExecuteShell_Exited(ByVal sender As Object, ByVal e As EventArgs) Handles ExecuteShell.Exited
        ' Restoring a saved report needs no run guard or cancel check and goes straight to loading
        ' the page.
        If openFile Then
            GenerateHtml()
        Else
            If entered_execute_exited Then
                Return
            End If
            ' Set before anything else, so a second Exited for the same run returns at once.
            entered_execute_exited = True
            If CanceledProcessing Then
                Try
                    ' A cancelled run shows a blank page instead of a report, and the form is made
                    ' usable again.
                    RightWriteBrowser.Navigate("about:blank")
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    SetWaitCursor(False)
                    EnableControls(True)
                    UpdateStatus("Ready")
                End Try
                Return
            End If
            ' Both event sources are switched off before the report is built. Analyze_Click
            ' switches them on again for the next run.
            ExecuteShell.EnableRaisingEvents = False
            OutPutFileWatcher.EnableRaisingEvents = False
            GenerateHtml()
        End If
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllToolStripMenuItem.Click, SelectAllContextItem.Click
        TextToAnalyzeRTB.SelectAll()
        ReportTabControl.SelectedTab = InputPage
    End Sub

    Public Function ReadTestFile() As String
        Dim result As String
        If My.Settings.DemoVersion Then
            result = String.Empty
        Else
            Try
                ' A hidden RichTextBox reads the file in plain-text mode and returns its Text. The
                ' control is disposed at the end of Using.
                Using reader As New RichTextBox()
                    reader.LoadFile(DataPath & "\test.out", RichTextBoxStreamType.PlainText)
                    result = reader.Text
                End Using
            Catch ex As IOException
                ' The error text is returned as if it were output, so the report build finds no
                ' markers in it.
                result = ex.Message & " ReadTestFile"
            End Try
        End If
        Return result
    End Function

    Private Sub OutPutFileWatcher_Changed(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles OutPutFileWatcher.Changed
        ' Any change in the watched folder reports the current size of test.out as progress.
        Dim outputInfo As New FileInfo(DataPath & "\test.out")
        UpdateStatus("Analyzing test.txt(" & CStr(outputInfo.Length) & ")...(please wait)")
    End Sub

    Private Sub SetOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim pages As New PropertyPages()
        If pages.ShowDialog() = DialogResult.OK Then
            ' Settings are saved and the style label and URL detection are applied again at once.
            ' Colours and fonts take effect at the next report build.
            My.Settings.Save()
            SetAnalysisStyle()
            TextToAnalyzeRTB.DetectUrls = My.Settings.RecognizeURLs
            UpdateStatus("Ready")
        End If
    End Sub

    Private Sub MaximizeMeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MaximizeMeButton.Click
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
            MaximizeMeButton.ToolTipText = "Maximize"
            MaximizeMeButton.Image = My.Resources.MaximizeMe
            Size = My.Settings.MyResizeValue
        Else
            ' The normal size is stored before maximizing, so normalizing can restore it.
            My.Settings.MyResizeValue = Size
            WindowState = FormWindowState.Maximized
            MaximizeMeButton.ToolTipText = "Normalize"
            MaximizeMeButton.Image = My.Resources.NormalizeMe
            My.Settings.Save()
        End If
    End Sub

    Private Sub GenerateHtml()
        If Not CanceledProcessing Then
            Try
                ' Navigation is asynchronous. The report is built later, in DocumentCompleted, on
                ' the template page loaded here.
                RightWriteBrowser.Navigate(Application.StartupPath & "\test.htm")
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    Private Sub ShowHtmlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowHtmlToolStripMenuItem.Click, ShowSummaryCode.Click
        ' The summary-code item dumps the results browser. Every other sender dumps the report
        ' browser.
        Dim shownBrowser As WebBrowser = If(sender Is ShowSummaryCode, ResultsBrowser, RightWriteBrowser)
        Dim htmlText As String = shownBrowser.Document.Title & vbCrLf & shownBrowser.Document.Body.InnerHtml
        Dim writer As New StreamWriter("htmltext.txt")
        writer.Write(htmlText)
        writer.Flush()
        writer.Close()
        ' Process.Start opens the dump file with its associated program.
        Process.Start("htmltext.txt")
    End Sub

    Private Sub Analyze_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AnalyzeButton.Click, AnalyzeToolStripButton.Click, AnalyzeToolStripMenuItem.Click
        ' Both flags must be cleared before the process starts, or a new run would look cancelled
        ' or already handled.
        CanceledProcessing = False
        entered_execute_exited = False
        EnableControls(False)
        SetWaitCursor(True)
        ' The input file is written before the engine starts, because the engine reads it.
        WriteTextFile(TextToAnalyzeRTB.Text)
        ' The engine is named by its path: a relative name is not looked up in WorkingDirectory.
        ExecuteShell.StartInfo.WorkingDirectory = DataPath
        ExecuteShell.StartInfo.FileName = Path.Combine(DataPath, "right.exe")
        ' Events are enabled before Start, so an engine that ends quickly still raises Exited.
        ExecuteShell.EnableRaisingEvents = True
        OutPutFileWatcher.EnableRaisingEvents = True
        UpdateStatus("Analyzing test.txt...(please wait)")
        ExecuteShell.Start()
    End Sub

    ''' <summary>
    ''' Creates an element of the given tag (a SPAN when none is given), appends it to the
    ''' report's body and returns it.
    ''' </summary>
    Private Function AppendText(ByVal text As String, ByVal tag As String, ByVal id As String, ByVal style As String) As HtmlElement
        ' An empty tag makes a SPAN, as the horizontal-rule line of the report relies on.
        Dim element As HtmlElement = RightWriteBrowser.Document.CreateElement(If(tag = String.Empty, "SPAN", tag))
        element.InnerText = text
        If id <> String.Empty Then element.Id = id
        If style <> String.Empty Then element.Style = style
        ' Returns the appended element, so callers can still set attributes or replace its
        ' OuterHtml.
        Return RightWriteBrowser.Document.Body.AppendChild(element)
    End Function

    ''' <summary>
    ''' The CSS for report paragraphs, the disclaimer and each kind of code, from the colour
    ''' settings.
    ''' </summary>
    Private Function GetCodeStyle(ByVal kind As String) As String
        Dim shade As Color
        ' The kind names match the Kind column of the Codes table. An unknown or empty kind yields
        ' an empty style, which leaves the span uncoloured.
        Select Case kind
            Case "disclaimer"
                Return "font-size:smaller; font-style:italic;"
            Case "paragraph"
                shade = My.Settings.Paragraph_Background
            Case "Usage"
                shade = My.Settings.UsageColor
            Case "Style"
                shade = My.Settings.StyleColor
            Case "Punctuation"
                shade = My.Settings.PunctuationColor
            Case "Grammar"
                shade = My.Settings.GrammarColor
            Case "Capitalization"
                shade = My.Settings.CapitalizationColor
            Case Else
                Return String.Empty
        End Select
        Return "background-color:" & ColorTranslator.ToHtml(shade) & ";"
    End Function

    ''' <summary>
    ''' The Codes row of the first rule number in the text, or Nothing when the table has none.
    ''' </summary>
    Private Function FindCode(ByVal code As String) As DataRowView
        ' The first run of digits in the text is the rule number. For "<<* 12. REPLACE utilize BY
        ' use *>>" the search is for Number "12".
        Dim position As Integer = xmlbs.Find("Number", Regex.Match(code, "\d+").Value)
        If position < 0 Then Return Nothing
        Return CType(xmlbs(position), DataRowView)
    End Function

    Private Function GetCode(ByVal code As String) As String
        Dim row As DataRowView = FindCode(code)
        If row Is Nothing Then Return String.Empty
        ' An empty kind is returned for a rule number not in the table.
        Return CStr(row("Kind"))
    End Function

    ''' <summary>
    ''' The marker's message with its rule number, for example "12. REPLACE utilize BY use".
    ''' </summary>
    Private Function CleanUpCodedLine(ByVal code As String) As String
        ' Only the ends are trimmed. The same characters inside the message stay.
        Return code.Trim("<"c, ">"c, "*"c, " "c)
    End Function

    ''' <summary>
    ''' The tooltip's text: the message, its kind and the explanation of its rule.
    ''' </summary>
    Private Function ClarifyCode(ByVal message As String, ByVal kind As String) As String
        Dim row As DataRowView = FindCode(message)
        ' Without a table row the message is returned unchanged, with no kind or explanation.
        If row Is Nothing Then Return message
        Return message & " (" & kind & "): " & CStr(row("Explanation"))
    End Function

    ''' <summary>
    ''' A SPAN, not yet in the document, that holds the code's tooltip text under an id made
    ''' from the code's index in the output.
    ''' </summary>
    Private Function MakeHiddenSpan(ByVal code As String, ByVal index As Integer) As HtmlElement
        Dim hiddenSpan As HtmlElement = RightWriteBrowser.Document.CreateElement("SPAN")
        hiddenSpan.Id = "code" & CStr(index)
        ' InnerText escapes the tooltip text. The span is returned detached, and callers insert
        ' its OuterHtml into a hidden DIV.
        hiddenSpan.InnerText = ClarifyCode(CleanUpCodedLine(code), GetCode(code))
        Return hiddenSpan
    End Function

    ''' <summary>
    ''' The coloured span around the text; hovering it shows the hidden span as a tooltip.
    ''' </summary>
    Private Function MakeSpan(ByVal code As String, ByVal text As String, ByVal hiddenId As String) As String
        ' The text is inserted as raw HTML, not escaped. The hidden span's id is passed to the
        ' hover handler in single quotes.
        Return "<span style=""" & GetCodeStyle(GetCode(code)) & """ onmouseover=""TagToTip('" & hiddenId & "')"" onmouseout=""UnTip()"">" & text & "</span>"
    End Function

    ''' <summary>
    ''' The text after a marker up to the next marker, or to the end.
    ''' </summary>
    Private Function GetParagraph(ByVal text As String, ByVal codeMatch As Match) As String
        Dim nextMatch As Match = codeMatch.NextMatch()
        ' NextMatch runs the regex again from the end of this match, so it reaches the same next
        ' marker as the collection.
        If nextMatch.Success Then Return GetParagraph(text, codeMatch, nextMatch)
        Return text.Substring(codeMatch.Index + codeMatch.Length)
    End Function

    ''' <summary>
    ''' The text between the end of the first match and the start of the second.
    ''' </summary>
    Private Function GetParagraph(ByVal text As String, ByVal startMatch As Match, ByVal endMatch As Match) As String
        ' For "A<<*1*>>B<<*2*>>" the first marker spans indexes 1 to 7 and the second starts at 9.
        ' Substring(8, 1) gives "B".
        Return text.Substring(startMatch.Index + startMatch.Length, endMatch.Index - startMatch.Index - startMatch.Length)
    End Function

    ''' <summary>
    ''' The trimmed text after the first colon of the first line matching the pattern.
    ''' </summary>
    Private Function ExtractValue(ByVal text As String, ByVal pattern As String) As String
        Dim found As MatchCollection = DoSearch(text, pattern)
        If found.Count = 0 Then Return String.Empty
        ' With no colon, IndexOf returns -1 and the whole matched text is returned, trimmed.
        ' "Grade: 8" gives "8".
        Return found(0).Value.Substring(found(0).Value.IndexOf(":"c) + 1).Trim()
    End Function

    ''' <summary>
    ''' The ordinal of a grade: 1st, 2nd, 3rd, 4th, 11th, 21st...
    ''' </summary>
    Private Function MakeGradeText(ByVal grade As Integer) As String
        ' Checking Mod 100 first sends 11 to 13 and 111 to 113 to "th". The Select then gives 21
        ' "21st" and 22 "22nd".
        If grade Mod 100 >= 11 And grade Mod 100 <= 13 Then Return CStr(grade) & "th"
        Select Case grade Mod 10
            Case 1
                Return CStr(grade) & "st"
            Case 2
                Return CStr(grade) & "nd"
            Case 3
                Return CStr(grade) & "rd"
            Case Else
                Return CStr(grade) & "th"
        End Select
    End Function

    ''' <summary>
    ''' The HTML colour of a summary chart: FK, FOG, ST, DS or JAR.
    ''' </summary>
    Private Function GetColor(ByVal chart As String) As String
        ' Case Else covers JAR and any unknown name, which all get the jargon colour.
        Select Case chart
            Case "FK"
                Return ColorTranslator.ToHtml(My.Settings.Flesh_Kincaid_BackColor)
            Case "FOG"
                Return ColorTranslator.ToHtml(My.Settings.Fog_BackColor)
            Case "ST"
                Return ColorTranslator.ToHtml(My.Settings.Relative_Strength_BackColor)
            Case "DS"
                Return ColorTranslator.ToHtml(My.Settings.Descriptive_Index_BackColor)
            Case Else
                Return ColorTranslator.ToHtml(My.Settings.Jargon_Index_BackBolor)
        End Select
    End Function

    ''' <summary>
    ''' Removes the last run's input and output.
    ''' </summary>
    Private Sub CleanFiles()
        ' Only the input and output files are removed. test.htm in the application folder stays.
        If File.Exists(DataPath & "\test.txt") Then File.Delete(DataPath & "\test.txt")
        If File.Exists(DataPath & "\test.out") Then File.Delete(DataPath & "\test.out")
    End Sub

    ''' <summary>
    ''' Waits for the given time while the window keeps handling its events.
    ''' </summary>
    Private Sub Wait(ByVal milliseconds As Integer)
        Dim waitUntil As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        ' Sleeps in 10 ms steps and pumps messages, so the form stays responsive and other
        ' handlers may run during the wait.
        Do While DateTime.Now < waitUntil
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Sub Paste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PasteButton.Click, PasteToolStripButton.Click, PasteToolStripMenuItem.Click, PasteContextMenuItem.Click
        ReportTabControl.SelectedTab = InputPage
        ' Replaces the current selection, or inserts at the caret, with the clipboard's text.
        TextToAnalyzeRTB.SelectedText = Clipboard.GetText()
        userpasted = True
    End Sub

    Private Sub Copy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyToolStripMenuItem.Click, CopyContextMenuItem.Click
        TextToAnalyzeRTB.Copy()
    End Sub

    Private Sub Clear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearButton.Click, ClearToolStripButton.Click, ClearToolStripMenuItem.Click
        ClearScreen()
    End Sub

    ''' <summary>
    ''' Empties the input and both report pages and forgets the open analysis report.
    ''' </summary>
    Private Sub ClearScreen()
        TextToAnalyzeRTB.Clear()
        ' Both browsers must already hold a loaded document, because each body is emptied
        ' directly.
        RightWriteBrowser.Document.Body.InnerHtml = String.Empty
        ResultsBrowser.Document.Body.InnerHtml = String.Empty
        CurAnalysisFile = Nothing
        ' openFile is cleared here, so the next analysis reads engine output instead of restoring
        ' the saved report.
        openFile = False
        StatusCurrentAnalysisReport.Text = String.Empty
        UpdateStatus("Ready")
        ReportTabControl.SelectedTab = InputPage
    End Sub

    Private Sub OpenTextFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenTextFileToolStripMenuItem.Click, OpenTextFile.Click
        Dim openDialog As New OpenFileDialog()
        openDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        If openDialog.ShowDialog() = DialogResult.OK Then
            ' Loaded as plain text, which replaces the box's whole content.
            TextToAnalyzeRTB.LoadFile(openDialog.FileName, RichTextBoxStreamType.PlainText)
            ReportTabControl.SelectedTab = InputPage
        End If
    End Sub

    Private Sub ShowOpenFileContextMenu(ByVal screenPoint As Point)
        OpenFileContextMenu.Show(screenPoint)
    End Sub

    Private Function isTextFile(ByVal fileName As String) As Boolean
        ' ToLower makes the extension check case-insensitive.
        Return fileName.ToLower().EndsWith(".txt")
    End Function

    Private Function isRwaFile(ByVal fileName As String) As Boolean
        Return fileName.ToLower().EndsWith(".rwa")
    End Function

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveToolStripMenuItem.Click
        Dim saveDialog As New SaveFileDialog()
        saveDialog.Filter = "Analysis reports (*.rwa)|*.rwa"
        If saveDialog.ShowDialog() = DialogResult.OK Then
            Dim report As New AnalysisFile()
            ' Both pages are stored as their current body HTML.
            report.Analysis = RightWriteBrowser.Document.Body.InnerHtml
            report.Results = ResultsBrowser.Document.Body.InnerHtml
            report.Save(saveDialog.FileName)
            StatusCurrentAnalysisReport.Text = Path.GetFileName(saveDialog.FileName)
        End If
    End Sub

    Private Sub OpenAnalysisFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenAnalysisFileMenuItem.Click, OpenAnalysisReport.Click
        Dim openDialog As New OpenFileDialog()
        openDialog.Filter = "Analysis reports (*.rwa)|*.rwa"
        ' Cancelling the dialog leaves the current report as it is.
        If openDialog.ShowDialog() = DialogResult.OK Then OpenSavedAnalysisFile(openDialog.FileName, sender, e)
    End Sub

    ''' <summary>
    ''' Reads a saved report and reloads the report page, whose DocumentCompleted then restores
    ''' both pages from it.
    ''' </summary>
    Private Sub OpenSavedAnalysisFile(ByVal fileName As String, ByVal sender As Object, ByVal e As EventArgs)
        Try
            CurAnalysisFile = AnalysisFile.Load(fileName)
            ' The flag must be set before GenerateHtml so that the page load takes the restore
            ' branch.
            openFile = True
            StatusCurrentAnalysisReport.Text = Path.GetFileName(fileName)
            GenerateHtml()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub Print_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintToolStripMenuItem.Click, PrintSummaryReportToolStripMenuItem.Click
        Try
            ' The plain Print item prints the report browser, and the summary item prints the
            ' results browser.
            If sender Is PrintToolStripMenuItem Then
                RightWriteBrowser.ShowPrintDialog()
            Else
                ResultsBrowser.ShowPrintDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub RightWriterForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        isformClosing = True
    End Sub

    Private Sub SpellCheckButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SpellCheckButton.Click
        Dim checkForm As New SpellCheckForm()
        checkForm.spellControl.Dictionary = WordDictionary
        checkForm.spellControl.Text = TextToAnalyzeRTB.Text
        ' The edited text replaces the input only when the dialog ends with OK.
        If checkForm.ShowDialog(Me) = DialogResult.OK Then TextToAnalyzeRTB.Text = checkForm.spellControl.Text
    End Sub

    Private Sub SetReportFontToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetReportFontToolStripMenuItem.Click
        Dim fontPicker As New FontDialog()
        fontPicker.Font = My.Settings.BodyFont
        If fontPicker.ShowDialog() = DialogResult.OK Then
            ' Saved at once but used at the next report load, where the body style is set.
            My.Settings.BodyFont = fontPicker.Font
            My.Settings.Save()
        End If
    End Sub

    Private Sub ReadMe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReadMeToolStripMenuItem.Click, HelpToolStripButton.Click
        Try
            ' Opens the read-me with its associated program. A failure goes to the status bar
            ' instead of a dialog.
            Process.Start(Path.Combine(Application.StartupPath, "ReadMe.txt"))
        Catch ex As Exception
            UpdateStatus(ex.Message)
        End Try
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutToolStripMenuItem.Click
        MessageBox.Show(Application.ProductName & " " & My.Application.Info.Version.ToString(), "About")
    End Sub
End Class
