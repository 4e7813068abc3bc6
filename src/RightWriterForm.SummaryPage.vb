' Builds a summary report as one HTML string from the analyzer's plain-text output file and shows
' it in ResultsBrowser each time that control finishes loading a document. The handler reads
' test.out into memory, pulls index values and text blocks out of it with ExtractValue, DoSearch
' and GetParagraph, and appends headings, explanations and CSS bar charts in a fixed section
' order: readability, word statistics, strength, descriptive, jargon, sentence suggestions and
' words to review. Later sections reuse startMatch and endMatch from earlier searches, so the
' order of the searches matters. If any step throws, the Catch shows either the stored
' CurAnalysisFile results or the partial report followed by the error message.
Imports System.Text.RegularExpressions
Partial Public Class RightWriterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tab page that the handler brings to the front after the report is placed in ResultsBrowser,
    ''' both on success and in the fallback path of the Catch.
    ''' </summary>
    Friend WithEvents SummaryPage As System.Windows.Forms.TabPage

#Region "Results Page"

    ''' <summary>
    ''' Runs in one of two modes. When openFile is set, it shows the stored results of
    ''' CurAnalysisFile. Otherwise it parses test.out and replaces the browser body with a newly
    ''' generated summary.
    ''' </summary>
    Private Sub ResultsBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles ResultsBrowser.DocumentCompleted
        ' Starts empty on purpose. The Catch treats a non-empty Output as proof that report
        ' building had begun, and only then shows the partial report instead of the stored
        ' results.
        Dim Output As String = String.Empty
        Dim FleschKincaidGradeText As String
        Dim FogGradeText As String
        Dim GradeLevelText As String
        Dim FkGradeValue As Double
        Dim FogGradeValue As Double
        Dim DescriptiveIndex As String
        Dim Jargon As String

        ' Stored-results mode skips all parsing. Clearing the flag makes the next document
        ' completion build a fresh summary from test.out.
        If openFile = True Then
            ResultsBrowser.Document.Body.InnerHtml = CurAnalysisFile.Results
            openFile = False
            Exit Sub
        End If
        Try
            Dim resultStr As String
            Using rt As New System.Windows.Forms.RichTextBox
                ' A RichTextBox loads the analyzer output as plain text, and the Using block
                ' disposes it once the text has been copied. If the file is missing or unreadable,
                ' control goes straight to the Catch while Output is still empty.
                rt.LoadFile(DataPath + "\test.out", RichTextBoxStreamType.PlainText)
                resultStr = rt.Text
            End Using
            ' The doctype, head and body tags are built into the string, but the finished string
            ' is later assigned to the body's InnerHtml rather than loaded as a whole document.
            Output =
            "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.1//EN"" ""http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd"">" &
            Environment.NewLine &
            "<html xmlns=""http://www.w3.org/1999/xhtml"">"
            Output += Environment.NewLine &
            "<head>" & _
            Environment.NewLine &
            "<title>RightWriter 5.0 Analysis Summary Report</title>" & _
            Environment.NewLine &
            "</head>" & _
            Environment.NewLine & _
            "<body background=""bg-summary.png"" style=""font-family:" & My.Settings.BodyFont.Name & "; font-size: " & My.Settings.BodyFont.Size & "pt;"">"
            Output += Environment.NewLine & "</body></html>"
            ' ***********************************************************************************************************
            'Document Readability Data
            ' ***********************************************************************************************************
            Output += "<blockquote>&nbsp;</blockquote>"
            Output += "<h2 align=""center""><strong>Right<em>Writer</em>  Summary</strong></h2>"


            Output += "<h2>Readability Index</h2>"
            ' Each value is read from the line that matches its pattern. Both values must be
            ' numeric text, because CDbl below throws on anything else and sends control to the
            ' Catch.
            Dim strReadabilityIndex As String = Me.ExtractValue(resultStr, "READABILITY INDEX:.*")
            Dim strFogIndex As String = Me.ExtractValue(resultStr, "The Fog Index for this document is :.*")
            'Calculate Some Grade Levels
            FogGradeText = MakeGradeText(CInt(Math.Round(CDbl(strFogIndex))))
            FleschKincaidGradeText = MakeGradeText(CInt(Math.Round(CDbl(strReadabilityIndex))))
            ' Adds both indexes plus 0.09, rounds the sum with CInt, then halves it, and CInt
            ' rounds that result again using banker's rounding. Example: Fog 10.2 and FK 7.5 give
            ' 17.79, which rounds to 18, halves to 9, and yields grade 9. Fog 9.4 and FK 7.5 give
            ' 16.99, which rounds to 17, halves to 8.5, and ends as grade 8.
            GradeLevelText = MakeGradeText(CInt(CInt(CDbl(strFogIndex) + CDbl(strReadabilityIndex) + 0.09) / 2))
            Output += Environment.NewLine & "<p><strong>The average reader will require a " & GradeLevelText & " grade level of education to understand this material.</strong></p>"

            Output += Environment.NewLine & "<blockquote>"
            ' The raw extracted strings are printed here unrounded. Only the grade texts in the
            ' explanation paragraph use rounded values.
            Output += Environment.NewLine & "<p>The Flesch-Kincaid Grade Level Index is : " & strReadabilityIndex & "<br />"
            Output += Environment.NewLine & "The Fog Index for this document is : " & strFogIndex & "<br />"
            Dim strFIndex As String = Me.ExtractValue(resultStr, "The Flesch Index for this document is :.*")
            Output += Environment.NewLine & "The Flesch Index for this document is : " & strFIndex & "</p>"
            Output += Environment.NewLine & "<blockquote>"
            Output += Environment.NewLine & "<p>The Readability Index is a measure of how easy or difficult it is to read the document based on the level of education needed by a reader to understand it. A good value for the Flesch-Kincaid Index is between 7 and 9. The possible Flesch-Kincaid values are between 1 and 50 with 1 being a first grade reading level and 50 being unreadable. The indexes are generally based on the number of words per sentence and the number of syllables per word. The Flesch Index rates on a scale of 1-100 and is basically the same as the Flesch-Kincaid index except expressed on a 100 point scale. </p>"
            Output += Environment.NewLine & "<p>A high rating, such as 13 does not indicate the material is appropriate for college level readers. It means the document is unnecessarily complex and hard to read. Most business and general writing falls between the 6th and 10th grade levels. </p>"
            ' Interpolates the three grade texts computed above, so this paragraph must come after
            ' the MakeGradeText calls.
            Output += Environment.NewLine & "<p>These numbers indicate the estimated reading grade level required to understand the material. According to the Flesch-Kincaid Index, which is the US Government Department Of Defense Standard for producing manuals, the reader of this document requires a " & FleschKincaidGradeText & " grade reading level to understand it. According to the Fog Index, the user requires a " & FogGradeText & " grade reading level. The average of these indicates your reader needs a " & GradeLevelText & " grade reading level. A reading score between 7th grade and 11th grade is considered good. Lower scores indicate simplistic text and higher scores will be difficult for most of the population to understand. </p>"
            Output += Environment.NewLine & "</blockquote>"


            '****************************************************************************************************************
            'The Readability Index Scale
            '*****************************************************************************************************************
            Output += Environment.NewLine & "<table width=""49%"" align=""center"" style=""font-family: sans-serif; font-size:10pt; border-collapse:collapse"">"
            ' Starts the readability chart: a labelled scale column, a 1-pixel axis column, then
            ' one bottom-aligned bar cell for each index.
            Output += Environment.NewLine & "<caption style=""font-size:12pt; font-weight:bold"">" & Environment.NewLine & "Readability Index" & Environment.NewLine & "</caption>"
            Output += Environment.NewLine & "<tr>"
            ' Fixed scale labels from 15 down to 1. Labels 7 to 11 are green and the rest are red,
            ' matching the 7th-to-11th-grade range praised in the text above.
            Output += Environment.NewLine & "<td width=""32"" style=""vertical-align:top; text-align:right; line-height:10pt; width:54pt""> <br />"
            Output += Environment.NewLine & "<strong><span style=""color:red;"">15-<br />"
            Output += Environment.NewLine & "14-<br />"
            Output += Environment.NewLine & "13-<br />"
            Output += Environment.NewLine & "12-<br />"
            Output += Environment.NewLine & "</span><span style=""color:green"">11-<br />"
            Output += Environment.NewLine & "10-<br />"
            Output += Environment.NewLine & "Good 9-<br />"
            Output += Environment.NewLine & " 8-<br />"
            Output += Environment.NewLine & " 7-</span><br />"
            Output += Environment.NewLine & "<span style=""color:red"">  6-<br />5-<br />"
            Output += Environment.NewLine & " 4-<br />"
            Output += Environment.NewLine & " 3-<br />"
            Output += Environment.NewLine & " 2-<br />"
            Output += Environment.NewLine & " 1-</span></strong><br /></td>"
            ' The zero-width cell exists only to draw the vertical axis line with its left border.
            Output += Environment.NewLine & "<td width=""1"" style=""width:1px; border-left:1px solid black""> </td>"
            ' vertical-align:bottom makes the empty spacer div plus the coloured div stack as a
            ' bar rising from the baseline.
            Output += Environment.NewLine & "<td width=""181"" style=""vertical-align:bottom; height:132pt"">"
            Output += Environment.NewLine & "<!-- Here the height is a percentage of the scale if the index is 5 and the scale is 15 that is 33% so set to 33% -->"
            ' The string index is converted implicitly and scaled to a percent of the cell height.
            ' FK is divided by 17 and Fog by 16, so FK 8.5 gives a 50% bar and Fog 12 gives a 75%
            ' bar.
            FkGradeValue = strReadabilityIndex / 17 * 100
            FogGradeValue = strFogIndex / 16 * 100
            ' Zero or negative indexes are raised to 2% so that a thin bar still shows and its
            ' label still has a place.
            If FkGradeValue <= 0 Then FkGradeValue = 2
            If FogGradeValue <= 0 Then FogGradeValue = 2
            ' The spacer takes the remaining height (100 minus the bar percent), so spacer and bar
            ' together fill the cell.
            Output += "<div style=""height:" & 100 - FkGradeValue & "%; font-size:10pt; width:100%"">"
            Output += "</div>"
            ' The bar colour comes from GetColor with a per-chart key: FK, FOG, ST, DS and JAR are
            ' used in this report.
            Output += Environment.NewLine & "<div style=""height:" & FkGradeValue.ToString & "%; background-color:" & GetColor("FK") & "; font-size:10pt; width:100%"" >"
            Output += Environment.NewLine & "<div align=""center"">" & "<strong>" & strReadabilityIndex & "</strong>" & "</div>"
            Output += Environment.NewLine & "</div></td>"
            Output += Environment.NewLine & "<td width=""214"" style=""vertical-align:bottom; height:132pt"">"
            Output += "<div style=""height:" & 100 - FogGradeValue & "%; font-size:10pt; width:100%"">"
            Output += "</div>"
            Output += Environment.NewLine & "<div style=""height:" & FogGradeValue.ToString & "%; background-color:" & GetColor("FOG") & "; font-size:10pt; width:100%"">"
            Output += Environment.NewLine & "<div align=""center"">" & "<strong>" & strFogIndex & "</strong>" & "</div>"
            Output += Environment.NewLine & "</div></td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "<tr>"
            ' Second row of the chart: a blank cell under the scale, then the axis cell and the
            ' names under each bar, each with a top border that forms the x-axis.
            Output += Environment.NewLine & "<td style=""vertical-align:top; text-align:right; line-height:10pt; width:24pt"">&nbsp;</td>"
            Output += Environment.NewLine & "<td height=""56"" style=""text-align:center; border-top:1px solid black""></td>"
            Output += Environment.NewLine & "<td colspan=""1"" style=""text-align:center; border-top:1px solid black"">Flesch-Kincaid Index</td>"
            Output += Environment.NewLine & "<td colspan=""1"" style=""text-align:center; border-top:1px solid black"">Fog Index</td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td></td>"
            Output += Environment.NewLine & "<td colspan=""5"">&nbsp;</td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "</table>"

            ' ****************************************************************************************************************
            'Word Statistics
            '*****************************************************************************************************************
            Dim startMatch As Match = Me.DoSearch(resultStr, "The Fog Index for this document is :.*")(0)
            Dim endMatch As Match = Me.DoSearch(resultStr, "STRENGTH INDEX:.*")(0)
            ' The statistics block is the text GetParagraph returns for the span between the Fog
            ' Index line and the STRENGTH INDEX line.
            Dim statText As String = Me.GetParagraph(resultStr, startMatch, endMatch)
            ' Because "." does not match a newline, each match is one "label: value" line from the
            ' block.
            Dim stats As MatchCollection = Me.DoSearch(statText, ".*:.*")
            Output += Environment.NewLine & "<p>&nbsp;</p>"
            Output += Environment.NewLine & "<h2> Word Statistics </h2>"
            Output += Environment.NewLine & "<ul>"
            If stats.Count > 0 Then
                For Each item As Match In stats
                    ' Trims spaces and line-break characters that the match may carry at either
                    ' end, so each list item is just the statistic text.
                    Output += "<li>" & item.Value.Trim(" ", Microsoft.VisualBasic.ControlChars.Cr, Microsoft.VisualBasic.ControlChars.Lf) & "</li>"
                Next
            End If
            Output += Environment.NewLine & "</ul>"
            Output += Environment.NewLine & "<blockquote>"
            Output += Environment.NewLine & "<p>&nbsp;</p>"
            Output += Environment.NewLine & "</blockquote>"
            ' ****************************************************************************************************************
            'Strength Index
            '*****************************************************************************************************************
            Dim strengthIndex As String = Me.ExtractValue(resultStr, "STRENGTH INDEX:.*")
            ' The strength value is a fraction shown as a percent, so 0.82 is printed as 82%.
            Output += Environment.NewLine & "<h2>STRENGTH INDEX: " & (CDbl(strengthIndex) * 100).ToString & "% </h2>"
            Output += Environment.NewLine & "<blockquote>"

            ' If a marker is missing, the error text goes into the report and the summary ends
            ' there, through the outer Catch.
            Try
                ' This literal, including its run of spaces, must match the analyzer's strength
                ' scale header exactly, or the search finds nothing.
                startMatch = Me.DoSearch(resultStr, "WEAK                                           STRONG")(0)
                ' This endMatch is read again later for the DESCRIPTIVE INDEX value, so it must
                ' not be reassigned before that point.
                endMatch = Me.DoSearch(resultStr, "DESCRIPTIVE INDEX:.*")(0)
            Catch ex As Exception
                Output += Environment.NewLine & ex.Message & " : " & ex.StackTrace
                Throw
            End Try
            Dim strengthText As String = Me.GetParagraph(resultStr, startMatch, endMatch)
            Try
                ' The bold heading is the strength block's text before its first colon. A failure
                ' here is written into the report along with the block text, and report building
                ' continues.
                Output += Environment.NewLine & "<p><strong>" & strengthText.Split(":")(0) & ":</strong></p>"
            Catch ex As Exception
                Output += Environment.NewLine & ex.Message & " : " & ex.StackTrace & " : strngthText(" & strengthText & ")"
            End Try
            Dim recommendationsHtml As String = "<ul>"
            Try
                ' The text after the first colon is split on hyphens, and each non-blank piece
                ' becomes a bullet. If there is no colon, indexing (1) throws, the empty Catch
                ' swallows the error, and an empty list is emitted.
                Dim strengthRecommendations() As String = strengthText.Split(":")(1).Split("-")
                If strengthRecommendations.Length > 0 Then
                    For Each item As String In strengthRecommendations
                        If item.Trim <> String.Empty Then
                            recommendationsHtml += "<li>" & item & "</li>"
                        End If

                    Next
                End If
            Catch ex As Exception
            End Try
            recommendationsHtml += Environment.NewLine & "</ul>"
            Output += Environment.NewLine & recommendationsHtml
            Output += Environment.NewLine & "<p>The Strength Index is a measure of the strength of the writing style. Manuals and business letters should have a strength of 80% or higher. Reports or technical documents should have a strength of 50% or higher.You can increase the strength of writing by using fewer complex sentences and using the active voice. </p>"
            Output += Environment.NewLine & "</blockquote>"
            Output += Environment.NewLine & "<table width=""32%"" align=""center"" style=""font-family:sans-serif; font-size:10pt; border-collapse:collapse"">"
            Output += Environment.NewLine & "<caption style=""font-size:12pt; font-weight:bold"">" & Environment.NewLine & "Strength Index" & Environment.NewLine & "</caption>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td width=""78"" style=""vertical-align:top; text-align:right; line-height:8pt; width:54pt""><br />"
            Output += Environment.NewLine & "<strong><span style=""color: green;"">Strong <BR /><BR />100-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "90-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "80-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "70-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "60-</span><br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "50-<br />"
            Output += Environment.NewLine & "-"
            Output += Environment.NewLine & "<br />" & Environment.NewLine & "<span style=""color: red;"">40-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "30-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "20-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "10-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "Weak 0-</span></strong><br /></td>"
            Output += Environment.NewLine & "<td width=""1"" style=""width:1px; border-left:1px solid black""></td>"
            Output += Environment.NewLine & "<td width=""197"" style=""vertical-align:bottom; height:70pt"">"
            ' Same scaling as the heading value, clamped to 2% when zero or below. For example,
            ' 0.82 gives a bar 82% of the 70pt cell and a spacer of 18%.
            Dim strengthPercent As Double = CDbl(strengthIndex) * 100
            If strengthPercent <= 0 Then strengthPercent = 2
            Output += "<div style=""height:" & 100 - strengthPercent & "%; font-size:10pt; width:100%"">"
            Output += "</div>"
            Output += Environment.NewLine & "<!-- Here the height is a percentage of the scale if the index is 5 and the scale is 15 that is 33% so set to 33% -->"
            Output += Environment.NewLine & "<div style=""height:" & strengthPercent.ToString & "%; background-color: " & Me.GetColor("ST") & "; font-size:0pt; width:80%; align=center""></div></td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td style=""vertical-align:top; text-align:right; line-height:10pt; width:24pt"">&nbsp;</td>"
            Output += Environment.NewLine & "<td height=""56"" style=""text-align:center; border-top:1px solid black""></td>"
            Output += Environment.NewLine & "<td colspan=""1"" style=""text-align:center; border-top:1px solid black"">Relative Strength</td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td></td>"
            Output += Environment.NewLine & "<td colspan=""4"">&nbsp;</td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "</table>"

            Output += Environment.NewLine & "<p>&nbsp;</p>"
            ' ****************************************************************************************************************
            'Descriptive Index
            '*****************************************************************************************************************
            DescriptiveIndex = endMatch.Value.Split(":")(1).Trim(vbCr, vbLf, " ")
            Output += Environment.NewLine & "<h2>DESCRIPTIVE INDEX: " & DescriptiveIndex & "</h2>"
            Output += Environment.NewLine & "<blockquote>"
            ' The pipes are escaped so that they match literally rather than acting as regex
            ' alternation. The spacing must match the analyzer's scale line exactly.
            startMatch = Me.DoSearch(resultStr, "TERSE  \| ------------ NORMAL ------------ \|     WORDY")(0)
            endMatch = Me.DoSearch(resultStr, "JARGON INDEX:.*")(0)
            Dim descriptiveIndexText As String = Me.GetParagraph(resultStr, startMatch, endMatch)
            ' The whole paragraph between the descriptive scale line and the JARGON INDEX line is
            ' shown in bold as it is, with no splitting.
            Output += Environment.NewLine & "<p><strong>" & descriptiveIndexText & "</strong></p>"
            Output += Environment.NewLine & "<p>The Descriptive Index is a measure of the use of adjectives and adverbs. Adjectives and adverbs are modifiers which alter the meaning of nouns and verbs. Too few indicate simplistic writing. Too many indicate an excessively wordy document. A normal value is from 0.2 to 0.9. Less than 0.2 indicates a choppy document that is very terse. Over 0.9 indicates the writing is overly descriptive. </p>"
            Output += Environment.NewLine & "</blockquote>"
            Output += Environment.NewLine & "<table width=""32%"" align=""center"" style=""font-family:sans-serif; font-size:10pt; border-collapse:collapse"">"
            Output += Environment.NewLine & "<caption style=""font-size:12pt; font-weight:bold"">" & Environment.NewLine & "Descriptive Index" & Environment.NewLine & "</caption>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td width=""78"" style=""vertical-align:top; text-align:right; line-height:8pt; width:54pt""><br />"
            Output += Environment.NewLine & "<strong><span style=""color: red;"">Wordy<br />"
            Output += Environment.NewLine & "<br />"
            Output += Environment.NewLine & "1.1-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "1.0-<br />"
            Output += Environment.NewLine & "-</span><br />"
            Output += Environment.NewLine & "0.9-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.8-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.7-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.6-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.5-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.4-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.3-<br /><span style=""color:red"">"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.2-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "Terse 0.1-<BR /></span></strong><br /></td>"
            Output += Environment.NewLine & "<td width=""1"" style=""width:1px; border-left:1px solid black""></td>"
            Output += Environment.NewLine & "<td width=""197"" style=""vertical-align:bottom; height:180pt""><!-- Here the height is a percentage of the scale if the index is 5 and the scale is 15 that is 33% so set to 33% -->"
            ' The descriptive value is multiplied by 77 to get the bar percent. For example, 0.5
            ' gives a 38.5% bar and a 61.5% spacer. A non-numeric value makes CDbl throw into the
            ' Catch.
            Dim descriptiveIndexPercent As Double = CDbl(DescriptiveIndex) * 77
            If descriptiveIndexPercent <= 0 Then descriptiveIndexPercent = 2
            Output += "<div style=""height:" & 100 - descriptiveIndexPercent & "%; font-size:10pt; width:100%"">"
            Output += "</div>"
            Output += Environment.NewLine & "<div style=""height:" & descriptiveIndexPercent.ToString & "%; background-color: " & GetColor("DS") & "; font-size:0pt; width:80%; align=center""></div></td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td style=""vertical-align:top; text-align:right; line-height:10pt; width:24pt"">&nbsp;</td>"
            Output += Environment.NewLine & "<td height=""56"" style=""text-align:center; border-top:1px solid black""></td>"
            Output += Environment.NewLine & "<td colspan=""1"" style=""text-align:center; border-top:1px solid black"">Descriptive Index </td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td></td>"
            Output += Environment.NewLine & "<td colspan=""4"">&nbsp;</td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "</table>"
            Output += Environment.NewLine & "<p>&nbsp;</p>"
            ' Read by pattern from the full output, independently of the matches held in
            ' startMatch and endMatch.
            Jargon = ExtractValue(resultStr, "JARGON INDEX:.*")
            Output += Environment.NewLine & "<h2>JARGON INDEX: " & Jargon & "</h2>"
            Output += Environment.NewLine & "<blockquote>"
            Output += Environment.NewLine & "<p>The Jargon Index measures the use of jargon and buzz words. These are often overused and may be inappropriate for formal writing. Jargon is the vocabulary used in specific professions. People outside of those professions, and also inside them, may not understand jargon words. Jargon also includes re-defining words by adding suffixes such as -wise and -ility. Saleswise, readability, functionality. Nouns ending in -ed, -ing, and -s can also be jargon such as inputted and mentoring. Jargon can also be an acronym like SETI or DMV. An index of over 0.5 indicates an excessive use of jargon. </p>"
            Output += Environment.NewLine & "</blockquote>"
            Output += Environment.NewLine & "<table width=""32%"" align=""center"" style=""font-family:sans-serif; font-size:10pt; border-collapse:collapse"">"
            Output += Environment.NewLine & "<caption style=""font-size:12pt; font-weight:bold"">" & Environment.NewLine & "Jargon Index" & Environment.NewLine & "</caption>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td width=""78"" style=""vertical-align:top; text-align:right; line-height:8pt; width:54pt""><br />"
            Output += Environment.NewLine & "<strong><span style=""color: red;"">Excessive<br />"
            Output += Environment.NewLine & "<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "1.0-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.9-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.8-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.7-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.6-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.5</span>-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "<span style=""color: green"">0.4-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.3-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "0.2-<br />"
            Output += Environment.NewLine & "-<br />"
            Output += Environment.NewLine & "Good 0.1-</span><br />"
            Output += Environment.NewLine & "</strong><br /></td>"
            Output += Environment.NewLine & "<td width=""1"" style=""width:1px; border-left:1px solid black""></td>"
            Output += Environment.NewLine & "<td width=""197"" style=""vertical-align:bottom; height:180pt""><!-- Here the height is a percentage of the scale if the index is 5 and the scale is 15 that is 33% so set to 33% -->"
            ' Unlike the other charts, this uses Decimal arithmetic and stores an Integer. The
            ' value 0.3 divided by 1.1 and multiplied by 100 gives 27.27, which CInt rounds to 27.
            Dim jargonPercent As Integer = CInt(CDec(Jargon) / 1.1D * 100)
            If jargonPercent <= 0 Then jargonPercent = 2
            Output += "<div style=""height:" & 100 - jargonPercent & "%; font-size:10pt; width:100%"">"
            Output += "</div>"
            Output += Environment.NewLine & "<div style=""height: " & jargonPercent.ToString & "%; background-color: " & Me.GetColor("JAR") & "; font-size:0pt; width:80%; align=center""></div></td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td style=""vertical-align:top; text-align:right; line-height:10pt; width:24pt"">&nbsp;</td>"
            Output += Environment.NewLine & "<td height=""56"" style=""text-align:center; border-top:1px solid black""></td>"
            Output += Environment.NewLine & "<td colspan=""1"" style=""text-align:center; border-top:1px solid black"">Jargon Index </td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "<tr>"
            Output += Environment.NewLine & "<td></td>"
            Output += Environment.NewLine & "<td colspan=""4"">&nbsp;</td>"
            Output += Environment.NewLine & "</tr>"
            Output += Environment.NewLine & "</table>"
            ' ****************************************************************************************************************
            'Sentence structure Suggestions
            '*****************************************************************************************************************

            'Extract the block of data
            Output += Environment.NewLine & "<p>&nbsp;</p>"
            Output += Environment.NewLine & "<p>&nbsp;</p>"
            Output += Environment.NewLine & "<p>&nbsp;</p>"
            ' The suggestions block runs from the recommendations header to the words-to-review
            ' marker. A missing marker throws into the Catch before the heading is written.
            startMatch = Me.DoSearch(resultStr, "SENTENCE STRUCTURE RECOMMENDATIONS:")(0)
            endMatch = Me.DoSearch(resultStr, "<< WORDS TO REVIEW >>")(0)
            Dim sentenceStr As String = Me.GetParagraph(resultStr, startMatch, endMatch)
            ' Lines are split on carriage return only, so any line-feed characters left in a piece
            ' stay part of that piece.
            Dim suggestions() As String = sentenceStr.Split(Microsoft.VisualBasic.ControlChars.Cr)
            If suggestions.Length > 0 Then
                Output += Environment.NewLine & "<h3>SENTENCE STRUCTURE RECOMMENDATIONS:      </h3>"
                Output += Environment.NewLine & "<blockquote>"
                Output += Environment.NewLine & "<p> These suggestions are based on repeated patterns and not individual sentences.</p>"
                Output += Environment.NewLine & "<ul>"
                For Each item As String In suggestions
                    If item <> String.Empty Then
                        ' For a numbered line the text between its first and second periods is
                        ' kept and trimmed, so "3. Use shorter sentences." becomes "Use shorter
                        ' sentences". Lines without a period are kept whole.
                        If item.Contains(".") Then
                            item = item.Split(".")(1).Trim
                        End If
                        Output += "<li>" & item & "</li>"
                    End If
                Next
                Output += Environment.NewLine & "</ul>"
                Output += Environment.NewLine & "</blockquote>"
            End If
            Output += Environment.NewLine & "<p>&nbsp;</p>"
            ' The trailing "." in this pattern is a regex wildcard, so it matches any character
            ' after "reader".
            startMatch = Me.DoSearch(resultStr, "its effect on the reader.")(0)
            endMatch = Me.DoSearch(resultStr, "<< END OF WORDS TO REVIEW LIST >>")(0)
            Dim wordsText As String = Me.GetParagraph(resultStr, startMatch, endMatch)
            ' Each match runs from the first digit on a line to the end of that line, so lines
            ' without a digit are dropped. Each match has one capture, so the inner loop runs once
            ' per match.
            stats = Me.DoSearch(wordsText, "[0-9].*")
            Output += "<p>"
            If stats.Count > 0 Then
                Output += Environment.NewLine & "<h3>WORDS TO REVIEW</h3>"
                Output += Environment.NewLine & "<blockquote>"
                Output += Environment.NewLine & "<p>Review this list for words that may confuse your message.</p>"
                Output += Environment.NewLine & "<p> These include words that are negative, frequently misused,"
                Output += Environment.NewLine & "colloquial, or jargon.  As you review each word, consider how it affects the reader.</p>"
                For Each item As Match In stats
                    For Each capture As System.Text.RegularExpressions.Capture In item.Captures
                        ' Blank entries left after trimming line breaks and spaces are skipped, so
                        ' empty lines produce no stray breaks.
                        If capture.Value.Trim(vbCr, vbLf, " ") <> String.Empty Then
                            Output += Environment.NewLine & capture.Value.Trim(vbCr, vbLf, " ") & "<br />"
                        End If
                    Next
                Next
                Output += "</p>"
                Output += Environment.NewLine & "<strong>End of Words to Review</strong>"
            End If
            Output += Environment.NewLine & "</blockquote>"

            Output += Environment.NewLine & "<p><strong>** END OF SUMMARY **</strong></p>"
            Output += Environment.NewLine & "<p align=""Center""><a href=""http://www.product-site.example""><span align=""right"">product-site.example</span></a>"
            Output += Environment.NewLine & "<p>"
            Output += Environment.NewLine & "<hr>"
            ' The footer records the current date in short format and the name of the Windows user
            ' running the program.
            Output += Environment.NewLine & "<span align=""Left"">Generated :" & Today.ToShortDateString & " by " & My.User.Name & "</span>"
            Output += Environment.NewLine & "<hr></body>"
            Output += Environment.NewLine & "</html>"

            ' Only this success path replaces the browser body with the full report, shows the
            ' summary tab and sets ResultsGenerated. The Catch leaves ResultsGenerated as it was.
            ResultsBrowser.Document.Body.InnerHtml = Output
            ReportTabControl.SelectedTab = SummaryPage
            ResultsGenerated = True

        Catch ex As Exception

            ' Fallback order: stored results are shown first, when a current analysis file exists,
            ' and then are overwritten by the partial report if any was built. If neither exists,
            ' the browser content and tab stay unchanged.
            If Me.CurAnalysisFile IsNot Nothing Then
                ResultsBrowser.Document.Body.InnerHtml = Me.CurAnalysisFile.Results
                ReportTabControl.SelectedTab = SummaryPage
            End If
            ' A non-empty Output means the failure happened after the report header was started.
            ' The reader then sees every section built so far, followed by the error message in
            ' bold.
            If Output <> String.Empty Then ResultsBrowser.Document.Body.InnerHtml = Output & Environment.NewLine & "<strong>" & ex.Message & "</strong>"
        End Try
    End Sub

#End Region

End Class
