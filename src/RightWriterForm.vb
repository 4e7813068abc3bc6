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

    Private ReadOnly DataPath As String
    Private ReadOnly xmlDataFile As String
    Private ReadOnly AllCodesPattern As String
    Private userpasted As Boolean
    Private entered_execute_exited As Boolean
    Private CanceledProcessing As Boolean
    Private xmlds As DataSet
    Private xmlbs As BindingSource
    Private CurAnalysisFile As AnalysisFile
    Private isformClosing As Boolean
    Private isAnalyzed As Boolean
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

    ''' <summary>
    ''' Builds the report after test.htm finishes loading. With openFile set it restores a saved
    ''' analysis; otherwise it parses the analyzer output in test.out and turns each marked code
    ''' into a highlighted span plus a hidden tooltip div.
    ''' </summary>
    Private Sub RightWriteBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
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

            ' Both flags are cleared up front, so isAnalyzed ends True only if the whole report is
            ' built without cancellation or an exception.
            isAnalyzed = False
            userpasted = False
            RightWriteBrowser.Document.Body.Style = "font-family:" & My.Settings.BodyFont.Name & "; font-size:" & CStr(My.Settings.BodyFont.Size) & "pt;"""
            RightWriteBrowser.Document.Body.SetAttribute("background", "bg.png")

            ' A saved analysis already holds its marked-up HTML, but the tooltip scripts have to
            ' be appended again. The Navigating handler is then called directly to jump to the
            ' summary anchor.
            If openFile Then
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
                ' The progress bar's range is the length of the output text. Each step sets Value
                ' to a match index, which is always below Length, so it stays in range.
                outputText = ReadTestFile()
                StatusProgressBar.Minimum = 0
                StatusProgressBar.Maximum = outputText.Length
                StatusProgressBar.Style = ProgressBarStyle.Continuous
                UpdateStatus("Generating html Report...")
                paraCount = 0
                tipCount = 0
                ReportTabControl.SelectedTab = HTMLPage
                codeMatches = DoSearch(outputText, AllCodesPattern)
                lastPara = String.Empty

                If codeMatches.Count > 0 Then
                    ' Text before the first code becomes the first paragraph.
                    curPara = outputText.Substring(0, codeMatches(0).Index)
                    paraElement = Nothing
                    emptyPara = False
                    lastMatch = Nothing
                    codesList = New List(Of String)

                    For Each codeMatch As Match In codeMatches
                        If CanceledProcessing Then
                            UpdateStatus("Ready")
                            Return
                        End If
                        Try
                            UpdateStatus("looking at " & codeMatch.Value)
                            ' The SUMMARY code ends the per-code loop. Nothing after it is parsed
                            ' as paragraphs.
                            If codeMatch.Value.Contains("SUMMARY") Then
                                Exit For
                            End If

                            ' An empty curPara means the previous code was followed directly by
                            ' another one. paraElement is then left unchanged, so this code marks
                            ' text in the same paragraph.
                            If curPara = String.Empty Then
                                emptyPara = True
                            Else
                                paraCount += 1
                                paraElement = AppendText(curPara.Trim(), "P", "para" & CStr(paraCount), GetCodeStyle("paragraph"))
                                emptyPara = False
                                If My.Settings.RecognizeURLs Then
                                    ' URLs are wrapped in links before any marker spans are
                                    ' inserted, so the positions searched below already include
                                    ' the anchor markup.
                                    urlMatches = DoSearch(paraElement.InnerHtml, "www\.[a-z].*\.\S{3}")
                                    If urlMatches.Count > 0 Then
                                        For Each urlMatch As Match In urlMatches
                                            paraElement.InnerHtml = paraElement.InnerHtml.Replace(urlMatch.Value, "<a href=""http://" & urlMatch.Value & """>" & urlMatch.Value & "</a>")
                                        Next
                                    End If
                                End If
                                ' Codes are tracked per paragraph, so the list restarts with each
                                ' new paragraph.
                                codesList = New List(Of String)
                            End If

                            ' The first whitespace-delimited run of the code line picks the
                            ' branch. Codes with a colon (other than the listed replace and
                            ' long-sentence kinds) take the text between the first colon and the
                            ' next asterisk. For example, "AB:foo*CD" gives "foo".
                            codedText = DoSearch(codeMatch.Value, "\s.*\s|\s..\s+.*\s|\s.*\s|\s..\s+.*\s.")(0).Value
                            If codedText.Contains(":") And Not (codedText.Contains("REPLACE BY") Or codedText.Contains("LONG SENTENCE") Or codedText.Contains("SPLIT INTO")) Then
                                codedText = codeMatch.Value.Split(":"c)(1).Split("*"c)(0)
                            ElseIf Not (codedText.Contains("IS SENTENCE TOO DIFFICULT?") Or codedText.Contains("DO SUBJECT AND VERB AGREE IN NUMBER?") Or codedText.Contains("REPLACE BY") Or codedText.Contains("LONG SENTENCE") Or codedText.Contains("SPLIT INTO") Or codedText.Contains("IS THIS AMBIGUOUS?") Or codedText.Contains("IS THIS A COMPLETE SENTENCE?") Or codedText.Contains("IS SENTENCE TOO NEGATIVE?") Or codedText.Contains("CAN SIMPLER TERMS BE USED?") Or codedText.Contains("REPEATED WORD *")) Then
                                ' Each pair is tried in order and the first non-empty result wins,
                                ' so reordering these searches changes which phrase gets marked.
                                searchResult = DoSearch1(codeMatch.Value, "REPLACE-BY")
                                If searchResult = String.Empty Then
                                    searchResult = DoSearch1(codeMatch.Value, "SHOULD-BE")
                                    If searchResult = String.Empty Then
                                        searchResult = DoSearch1(codeMatch.Value, "AFTER-?")
                                        If searchResult = String.Empty Then
                                            searchResult = DoSearch1(codeMatch.Value, "BY-\*{1}>{1}")
                                            If searchResult = String.Empty Then
                                                searchResult = DoSearch1(codeMatch.Value, "\?{1}-\*{1}>{1}")
                                                If searchResult = String.Empty Then
                                                    searchResult = DoSearch1(codeMatch.Value, "IS-BEING")
                                                    If searchResult = String.Empty Then
                                                        searchResult = DoSearch1(codeMatch.Value, "IS-CORRECT")
                                                        If searchResult = String.Empty Then
                                                            searchResult = DoSearch1(codeMatch.Value, "WITH-\*{1}>{1}")
                                                            ' Only the WITH pair strips surrounding double
                                                            ' quotes from the result.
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
                                ' Question-style codes have no target phrase. They produce a
                                ' tooltip only, with no span in the paragraph.
                                codedText = String.Empty
                            End If

                            If CanceledProcessing Then
                                UpdateStatus("Ready")
                                Return
                            End If

                            ' The phrase is located in three tries: the exact text, then with one
                            ' leading space, then trimmed. The trimmed match is accepted only if
                            ' the text around it contains punctuation or markup characters.
                            If codedText <> String.Empty And codedText.Trim() <> String.Empty Then
                                position = paraElement.InnerHtml.IndexOf(codedText)
                                If position < 0 Then position = paraElement.InnerHtml.IndexOf(" " & codedText.Trim())
                                If position >= 0 Then
                                    ' A match found by either of the first two tries is stored
                                    ' with a single leading space. The check on the marker's line
                                    ' trims it again if that form is not present.
                                    codedText = " " & codedText.Trim()
                                ElseIf position < 0 Then
                                    position = paraElement.InnerHtml.IndexOf(codedText.Trim())
                                    ' position must be above 0 because the surrounding text starts
                                    ' one character earlier at position - 1.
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

                                ' When the phrase cannot be placed, the code still gets its hidden
                                ' span and tooltip, but the paragraph text is left unmarked.
                                If position < 0 Then
                                    Dim hiddenDiv As HtmlElement = RightWriteBrowser.Document.CreateElement("DIV")
                                    hiddenDiv.Style = "display:none"
                                    hiddenDiv = RightWriteBrowser.Document.CreateElement("DIV")
                                    hiddenDiv.Style = "display:none"
                                    ' The hidden span's id comes from the match index and is
                                    ' passed to MakeSpan, which ties the tooltip to that span.
                                    Dim hiddenSpan As HtmlElement = MakeHiddenSpan(codeMatch.Value, codeMatch.Index)
                                    hiddenDiv.InnerHtml = hiddenSpan.OuterHtml
                                    RightWriteBrowser.Document.Body.AppendChild(hiddenDiv)
                                    tipCount += 1
                                    ' Tooltip div ids run ttip1, ttip2, ... in code order, one for
                                    ' each code handled.
                                    Dim tipDiv As HtmlElement = AppendText("", "DIV", "ttip" & CStr(tipCount), GetCodeStyle(GetCode(codeMatch.Value)))
                                    tipDiv.InnerHtml = MakeSpan(codeMatch.Value, ClarifyCode(CleanUpCodedLine(codeMatch.Value), GetCode(codeMatch.Value)), hiddenSpan.Id)
                                Else
                                    Dim hiddenDiv As HtmlElement = RightWriteBrowser.Document.CreateElement("DIV")
                                    hiddenDiv.Style = "display:none"
                                    Dim hiddenSpan As HtmlElement = MakeHiddenSpan(codeMatch.Value, codeMatch.Index)
                                    hiddenDiv.InnerHtml = hiddenSpan.OuterHtml
                                    RightWriteBrowser.Document.Body.AppendChild(hiddenDiv)
                                    If Not paraElement.InnerHtml.Contains(codedText) Then codedText = codedText.Trim()
                                    ' The removed length equals the matched text's length. For
                                    ' example, " word" at position 10 removes characters 10 to 14
                                    ' and puts the span in their place.
                                    Dim spanLength As Integer = codedText.Length
                                    Dim spanHtml As String = MakeSpan(codeMatch.Value, codedText, hiddenSpan.Id)
                                    paraElement.InnerHtml = paraElement.InnerHtml.Remove(position, spanLength)
                                    paraElement.InnerHtml = paraElement.InnerHtml.Insert(position, spanHtml)
                                    tipCount += 1
                                    Dim tipDiv As HtmlElement = AppendText("", "DIV", "ttip" & CStr(tipCount), GetCodeStyle(GetCode(codeMatch.Value)))
                                    tipDiv.InnerHtml = MakeSpan(codeMatch.Value, ClarifyCode(CleanUpCodedLine(codeMatch.Value), GetCode(codeMatch.Value)), hiddenSpan.Id)
                                End If
                            Else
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
                            ' GetParaGraph yields the text following this code. An empty result
                            ' means the next code belongs to the current paragraph, so no
                            ' paragraph break is added.
                            curPara = GetParaGraph(outputText, codeMatch)
                            If curPara <> String.Empty Then AppendText(vbCrLf, "P", String.Empty, String.Empty)
                            StatusProgressBar.Value = codeMatch.Index
                            lastMatch = codeMatch
                            If CanceledProcessing Then
                                UpdateStatus("Ready")
                                Return
                            End If
                            paraElement.ScrollIntoView(True)
                            ' DoEvents lets a Stop click set CanceledProcessing, which the cancel
                            ' checks at the top and bottom of each pass then see.
                            Application.DoEvents()
                            UpdateStatus("Getting next match...")
                        Catch matchEx As Exception
                            UpdateStatus(matchEx.Message)
                        End Try
                    Next

                    ' Text left after the last code is appended as a final paragraph. When it is
                    ' empty, lastPara is kept instead.
                    If curPara = String.Empty Then
                        curPara = lastPara
                    Else
                        paraCount += 1
                        AppendText(curPara, "DIV", "para" & CStr(paraCount), GetCodeStyle("paragraph"))
                    End If
                    summaryLink = AppendText("See summary page for analysis summary", "a", String.Empty, String.Empty)
                    summaryLink.SetAttribute("href", "#ShowSummary")
                    summaryLink.ScrollIntoView(True)
                    AppendText(vbCrLf, String.Empty, String.Empty, String.Empty).OuterHtml = "<hr />"
                    footer = AppendText(String.Empty, "P", String.Empty, String.Empty)
                    footer.OuterHtml = "Right<em>Writer</em> Analysis Completed " & Format(DateTime.Today, "MMM dd yyyy") & " using " & AnalysisStyle.Text & " Analysis Method"
                    AppendText(vbCrLf, "P", String.Empty, String.Empty)
                    AppendText(My.Settings.DisclaimerText, "P", String.Empty, GetCodeStyle("disclaimer"))
                    RightWriteBrowser.Document.GetElementById("para1").ScrollIntoView(True)
                    isAnalyzed = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' The Finally block also runs after the cancel Returns inside the Try, so controls are
            ' always re-enabled and the status ends as "Done".
            EnableControls(True)
            SetWaitCursor(False)
            UpdateStatus("Done")
        End Try
    End Sub

    ''' <summary>
    ''' Skipped while the form is closing. DoEvents here can run other queued handlers, including
    ''' Stop, in the middle of a caller's work.
    ''' </summary>
    Private Sub UpdateStatus(ByVal message As String)
        If Not isformClosing Then
            RightWriterSP.Text = message
            Me.Update()
            Application.DoEvents()
        End If
    End Sub

    Private Sub RightWriterForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        CleanFiles()
        TextToAnalyzeRTB.ScrollBars = RichTextBoxScrollBars.ForcedBoth
        Me.Refresh()
        TextToAnalyzeRTB.Update()
        Me.Update()
        xmlds = New DataSet()
        ' The "Codes" table from the XML data file backs xmlbs, so that table name must exist in
        ' the file.
        xmlds.ReadXml(xmlDataFile)
        xmlbs = New BindingSource(xmlds, "Codes")
        TextToAnalyzeRTB.AllowDrop = True
        ReportTabControl.SelectedTab = InputPage
        Application.DoEvents()
        SetAnalysisStyle()
        WordDictionary.DictionaryFolder = Application.StartupPath
        WordDictionary.Initialize()
        If My.Settings.DemoVersion Then OpenAnalysisFile_Click(sender, e)
        ' Set last so that relative paths used afterwards, such as htmltext.txt, resolve against
        ' the startup folder.
        Directory.SetCurrentDirectory(Application.StartupPath)
    End Sub

    Private Sub SetAnalysisStyle()
        If My.Settings.GeneralStyleChecked Then
            AnalysisStyle.Text = "General/Business"
        ElseIf My.Settings.FictionIsChecked Then
            AnalysisStyle.Text = "Fiction"
        Else
            AnalysisStyle.Text = "Technical"
        End If
    End Sub

    ''' <summary>
    ''' True when there is input text, test.txt is gone and test.htm exists. And does not
    ''' short-circuit, so both file checks always run.
    ''' </summary>
    Private Function isReanalyze() As Boolean
        Return TextToAnalyzeRTB.Text <> String.Empty And Not My.Computer.FileSystem.FileExists(DataPath & "\test.txt") And My.Computer.FileSystem.FileExists(DataPath & "\test.htm")
    End Function

    ''' <summary>
    ''' Only the form's direct child controls are changed. StopButton always keeps the default
    ''' cursor so it can still be clicked.
    ''' </summary>
    Public Sub SetWaitCursor(ByVal wait As Boolean)
        If wait Then
            For Each ctl As Control In Me.Controls
                ctl.Cursor = Cursors.WaitCursor
            Next
        Else
            For Each ctl As Control In Me.Controls
                ctl.Cursor = Cursors.Default
            Next
        End If
        StopButton.Cursor = Cursors.Default
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' StopButton and the progress bar always take the opposite state to the other controls.
    ''' </summary>
    Public Sub EnableControls(ByVal enabled As Boolean)
        PasteButton.Enabled = enabled
        AnalyzeButton.Enabled = enabled
        ClearButton.Enabled = enabled
        ReportTabControl.Enabled = enabled
        StopButton.Enabled = Not enabled
        RightWriterMainMenuStrip.Enabled = enabled
        OpenTextFile.Enabled = enabled
        OpenToolStripButton.Enabled = enabled
        PasteToolStripButton.Enabled = enabled
        AnalyzeToolStripButton.Enabled = enabled
        ClearToolStripButton.Enabled = enabled
        StatusProgressBar.Visible = Not enabled
    End Sub

    ''' <summary>
    ''' Returns Nothing when the pattern fails to compile. Callers that index the result with (0)
    ''' rely on the pattern being valid.
    ''' </summary>
    Public Function DoSearch(ByVal stringtotest As String, ByVal pattern As String) As MatchCollection
        Dim matches As MatchCollection
        Try
            matches = Regex.Matches(stringtotest, pattern, RegexOptions.None)
        Catch ex As Exception
            Console.WriteLine("Nothing returned from DeoSearch()")
            matches = Nothing
        End Try
        Return matches
    End Function

    ''' <summary>
    ''' The pattern is "A-B", split on '-', so neither half may contain a hyphen. It returns the
    ''' trimmed text between the end of the first A match and the start of the first B match. For
    ''' example, "REPLACE-BY" on "X REPLACE foo BY bar" gives "foo".
    ''' </summary>
    Public Function DoSearch1(ByVal stringtotest As String, ByVal pattern As String) As String
        Dim length As Integer
        Dim start As Integer = -1
        length = -1
        Dim firstMatch, secondMatch As Match
        Try
            firstMatch = Me.DoSearch(stringtotest, pattern.Split("-"c)(0))(0)
            secondMatch = Me.DoSearch(stringtotest, pattern.Split("-"c)(1))(0)
            start = firstMatch.Index + firstMatch.Length
            length = secondMatch.Index - start
        Catch ex As ArgumentOutOfRangeException
        End Try
        ' B appearing before A gives a negative length and an empty result.
        If length < 0 Or start < 0 Then
            Return String.Empty
        Else
            Return stringtotest.Substring(start, length).Trim()
        End If
    End Function

    Private Sub StopButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Only sets the flag. The report loop and the Exited handler stop at their next check of
        ' it.
        CanceledProcessing = True
        UpdateStatus("Canceling Operation...(please wait)")
        EnableControls(True)
        SetWaitCursor(False)
        Wait(1500)
        UpdateStatus("Ready")
    End Sub

    Public Sub WriteTextFile(ByVal inputtext As String)
        ' Overwrites test.txt in DataPath. This is the analyzer's input file.
        Dim writer As New StreamWriter(DataPath & "\test.txt")
        writer.Write(inputtext)
        writer.Flush()
        writer.Close()
    End Sub

    Private Sub OpenToolStripButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Moves the point down by the toolstrip height so the menu opens below the button, then
        ' converts it to screen coordinates.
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
                If My.Computer.FileSystem.FileExists(dataFile) Then My.Computer.FileSystem.DeleteFile(dataFile)
            Catch ex As IOException
                MessageBox.Show(ex.Message & vbCrLf & ex.TargetSite.Module.Name, ex.Source)
            End Try
        Next
        End
        Application.ExitThread()
    End Sub

    Private Sub ExicuteShell_Exited(ByVal sender As Object, ByVal e As EventArgs)
        If openFile Then
            GenerateHtml()
        Else
            ' Only the first Exited event is handled. This method never resets the flag.
            If entered_execute_exited Then
                Return
            End If
            entered_execute_exited = True
            If CanceledProcessing Then
                Try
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
            ' Events are turned off before navigating so that late process or watcher events
            ' cannot start a second report.
            ExecuteShell.EnableRaisingEvents = False
            OutPutFileWatcher.EnableRaisingEvents = False
            GenerateHtml()
        End If
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        TextToAnalyzeRTB.SelectAll()
        ReportTabControl.SelectedTab = InputPage
    End Sub

    Public Function ReadTestFile() As String
        Dim result As String
        If My.Settings.DemoVersion Then
            result = String.Empty
        Else
            Try
                Dim fileText As String
                Dim reader As New RichTextBox()
                ' The file is read through a RichTextBox in plain-text mode and disposed straight
                ' after.
                reader.LoadFile(DataPath & "\test.out", RichTextBoxStreamType.PlainText)
                fileText = reader.Text
                reader.Dispose()
                result = fileText
            Catch ex As FileNotFoundException
                ' On a missing file the error message is returned as the text and then parsed as
                ' analyzer output. The demo build returns empty text, which yields no codes.
                result = ex.Message & " ReadTestFile"
            End Try
        End If
        Return result
    End Function

    Private Sub OutPutFileWatcher_Changed(ByVal sender As Object, ByVal e As FileSystemEventArgs)
        Dim outputInfo As New FileInfo(DataPath & "\test.out")
        ' Shows the growing size of test.out while the analyzer writes it.
        UpdateStatus("Analyzing test.txt(" & CStr(outputInfo.Length) & ")...(please wait)")
        outputInfo = Nothing
    End Sub

    Private Sub SetOptions_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim pages As New PropertyPages()
        If pages.ShowDialog() = DialogResult.OK Then
            ' Settings are saved and reapplied only when the dialog is confirmed with OK.
            My.Settings.Save()
            SetAnalysisStyle()
            TextToAnalyzeRTB.DetectUrls = My.Settings.RecognizeURLs
            UpdateStatus("Ready")
        End If
    End Sub

    Private Sub MaximizeMeButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
            MaximizeMeButton.ToolTipText = "Maximize"
            MaximizeMeButton.Image = My.Resources.MaximizeMe
            Size = My.Settings.MyResizeValue
        Else
            ' The normal size is stored before maximizing so it can be restored afterwards.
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
                ' Navigation raises DocumentCompleted, which builds the report.
                RightWriteBrowser.Navigate(Application.StartupPath & "\test.htm")
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            End Try
        End If
    End Sub

    Private Sub ShowHtmlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim htmlText As String = RightWriteBrowser.Document.Title & vbCrLf & RightWriteBrowser.Document.Body.InnerHtml
        ' Relative path, so the file lands in the current directory and opens with the shell's
        ' default program for .txt.
        Dim writer As New StreamWriter("htmltext.txt")
        writer.Write(htmlText)
        writer.Flush()
        writer.Close()
        Process.Start("htmltext.txt")
    End Sub
End Class
