' Stand-in for the outside grammar and style analysis engine, which cannot be had. The program
' runs it as Data\right.exe /B test.txt test.out in its Data folder. It reads the input text and
' the style rules in RWCONFIG.DCT (General/Business values when that file is missing), writes the
' text back with a <<* N. ... *>> marker after each sentence for every rule the sentence breaks,
' and then a <<** SUMMARY **>> of figures computed from the text, in the layout that
' RightWriterForm.vb and RightWriterForm.SummaryPage.vb parse.
Module Engine

    ''' <summary>
    ''' Words with a plainer substitute (rule 12).
    ''' </summary>
    Private ReadOnly simpler As New Dictionary(Of String, String) From {
        {"utilize", "use"}, {"utilise", "use"}, {"commence", "begin"}, {"terminate", "end"},
        {"facilitate", "help"}, {"endeavor", "try"}, {"purchase", "buy"}, {"approximately", "about"},
        {"demonstrate", "show"}, {"sufficient", "enough"}, {"assistance", "help"}, {"numerous", "many"},
        {"additional", "more"}, {"obtain", "get"}, {"subsequently", "later"}, {"individuals", "people"},
        {"initiate", "start"}, {"modify", "change"}, {"indicate", "show"}, {"inform", "tell"}}

    ''' <summary>
    ''' Phrases that say in several words what one or two would say (rule 7).
    ''' </summary>
    Private Const WordyPattern As String = "\b(?:in order to|due to the fact that|at this point in time|in the event that|" &
        "for the purpose of|a large number of|in spite of the fact that|has the ability to|on a daily basis|" &
        "at the present time|in the near future|with regard to|it is important to note that)\b"

    ''' <summary>
    ''' A form of "be" followed by a past participle (rule 14).
    ''' </summary>
    Private Const PassivePattern As String = "\b(?:am|is|are|was|were|be|been|being) (?:[a-z]{2,}ed|known|made|done|" &
        "given|taken|seen|written|shown|found|built|sent|told|held|kept|paid|brought|bought|chosen|spoken|broken|" &
        "driven|forgotten|hidden|sold)\b"

    Private ReadOnly jargonWords As New HashSet(Of String) From {
        "utilize", "leverage", "synergy", "paradigm", "proactive", "prioritize", "optimize", "finalize",
        "incentivize", "impactful", "actionable", "deliverable", "deliverables", "bandwidth", "stakeholder",
        "stakeholders", "mindshare", "inputted", "functionality"}

    ''' <summary>
    ''' Negative, often misused or colloquial words listed for review in the summary.
    ''' </summary>
    Private ReadOnly reviewWords As New HashSet(Of String) From {
        "never", "fail", "failure", "problem", "impossible", "unfortunately", "cannot", "irregardless",
        "literally", "basically", "actually", "very", "really", "stuff", "things", "got", "lots", "affect",
        "effect", "principal", "principle"}

    Private ReadOnly adjectiveWords As New HashSet(Of String) From {
        "very", "quite", "good", "bad", "great", "new", "old", "big", "small", "large", "little", "high", "low"}

    Private longLimit As Integer = 25
    Private flagPassive As Boolean = True
    Private words, syllables, complex, letters, sentences, paragraphs, modifiers, jargon As Integer
    Private longCount, passiveCount, wordyCount, replaceCount, weakCount As Integer
    Private ReadOnly distinct As New HashSet(Of String)
    Private ReadOnly review As New List(Of String)
    Private ReadOnly firstWords As New Dictionary(Of String, Integer)
    Private ReadOnly lengths As New List(Of Integer)

    Sub Main(ByVal args As String())
        Dim files As New List(Of String)
        For Each argument As String In args
            If Not argument.StartsWith("/") Then files.Add(argument)
        Next
        Dim inFile As String = If(files.Count > 0, files(0), "test.txt")
        Dim outFile As String = If(files.Count > 1, files(1), "test.out")

        If File.Exists("RWCONFIG.DCT") Then
            For Each line As String In File.ReadAllLines("RWCONFIG.DCT")
                Dim parts() As String = line.Split("="c)
                If line.StartsWith(";") OrElse parts.Length <> 2 Then Continue For
                Select Case parts(0).Trim().ToUpperInvariant()
                    Case "LONGSENTENCE" : longLimit = CInt(parts(1).Trim())
                    Case "PASSIVE" : flagPassive = parts(1).Trim().ToUpperInvariant() = "YES"
                End Select
            Next
        End If

        ' Each line is a paragraph. Sentences end at . ! or ? (with any closing quote or bracket)
        ' before a space, or at the end of the line; markers go straight after the sentence.
        Dim out As New StringBuilder()
        Dim pieces() As String = Regex.Split(File.ReadAllText(inFile), "(\r\n|\n|\r)")
        For index As Integer = 0 To pieces.Length - 1
            Dim line As String = pieces(index)
            If index Mod 2 = 1 Then
                out.Append(line)
                Continue For
            End If
            If line.Trim() <> "" Then paragraphs += 1
            Dim position As Integer = 0
            For Each sentence As Match In Regex.Matches(line, "\S.*?(?:[.!?]+[""')\]]*(?=\s|$)|$)")
                out.Append(line, position, sentence.Index + sentence.Length - position)
                position = sentence.Index + sentence.Length
                out.Append(CheckSentence(sentence.Value))
            Next
            out.Append(line.Substring(position))
        Next

        out.Append(vbCrLf & "<<** SUMMARY **>>" & vbCrLf)
        WriteSummary(out)
        File.WriteAllText(outFile, out.ToString())
    End Sub

    ''' <summary>
    ''' Counts the sentence's words and returns its markers, back to back.
    ''' </summary>
    Private Function CheckSentence(ByVal sentence As String) As String
        Dim wordMatches As MatchCollection = Regex.Matches(sentence, "[A-Za-z]+(?:'[A-Za-z]+)*")
        If wordMatches.Count = 0 Then Return ""
        sentences += 1
        lengths.Add(wordMatches.Count)
        Dim first As String = wordMatches(0).Value.ToLowerInvariant()
        firstWords(first) = If(firstWords.ContainsKey(first), firstWords(first), 0) + 1

        Dim marks As New StringBuilder()
        Dim seen As New HashSet(Of String)
        Dim weak As Boolean = False
        For Each wordMatch As Match In wordMatches
            Dim lowerWord As String = wordMatch.Value.ToLowerInvariant()
            Dim syllableCount As Integer = CountSyllables(lowerWord)
            words += 1
            letters += wordMatch.Length
            syllables += syllableCount
            If syllableCount >= 3 Then complex += 1
            distinct.Add(lowerWord)
            If adjectiveWords.Contains(lowerWord) OrElse Regex.IsMatch(lowerWord, "^(?!only$|family$|reply$|apply$|supply$|early$).{2,}(ly|ful|ous|ive|able|ible|less)$") Then modifiers += 1
            Dim isJargon As Boolean = jargonWords.Contains(lowerWord) OrElse (lowerWord.EndsWith("wise") AndAlso lowerWord.Length > 5 AndAlso lowerWord <> "otherwise" AndAlso lowerWord <> "likewise") OrElse Regex.IsMatch(wordMatch.Value, "^[A-Z]{2,}$")
            If isJargon Then jargon += 1
            If (isJargon OrElse reviewWords.Contains(lowerWord)) AndAlso Not review.Contains(lowerWord) Then review.Add(lowerWord)
            If simpler.ContainsKey(lowerWord) AndAlso seen.Add(wordMatch.Value) Then
                Dim better As String = simpler(lowerWord)
                If Char.IsUpper(wordMatch.Value(0)) Then better = Char.ToUpper(better(0)) & better.Substring(1)
                marks.Append("<<* 12. REPLACE " & wordMatch.Value & " BY " & better & " *>>")
                replaceCount += 1
                weak = True
            End If
        Next
        For Each wordyMatch As Match In Regex.Matches(sentence, WordyPattern, RegexOptions.IgnoreCase)
            If seen.Add(wordyMatch.Value) Then marks.Append("<<* 7. WORDY: " & wordyMatch.Value & " *>>")
            wordyCount += 1
            weak = True
        Next
        If flagPassive Then
            For Each passiveMatch As Match In Regex.Matches(sentence, PassivePattern, RegexOptions.IgnoreCase)
                If seen.Add(passiveMatch.Value) Then marks.Append("<<* 14. PASSIVE VOICE: " & passiveMatch.Value & " *>>")
                passiveCount += 1
                weak = True
            Next
        End If
        If Regex.IsMatch(sentence, "(?<![A-Za-z'])i(?![A-Za-z'.])") Then marks.Append("<<* 9. CAPITALIZE: i *>>")
        For Each spaceMatch As Match In Regex.Matches(sentence, "[A-Za-z]+ +[,;!?.]")
            If seen.Add(spaceMatch.Value) Then marks.Append("<<* 10. SPACE BEFORE PUNCTUATION: " & spaceMatch.Value & " *>>")
        Next
        For Each repeatMatch As Match In Regex.Matches(sentence, "\b([A-Za-z]+)\s+\1\b", RegexOptions.IgnoreCase)
            If seen.Add(repeatMatch.Groups(1).Value.ToLowerInvariant()) Then marks.Append("<<* 5. REPEATED WORD * " & repeatMatch.Groups(1).Value & " *>>")
        Next
        If wordMatches.Count > longLimit Then
            marks.Append("<<* 3. LONG SENTENCE: " & CStr(wordMatches.Count) & " WORDS *>>")
            longCount += 1
            weak = True
        End If
        If weak Then weakCount += 1
        Return marks.ToString()
    End Function

    ''' <summary>
    ''' Vowel groups, less a silent final e, ed or es.
    ''' </summary>
    Private Function CountSyllables(ByVal word As String) As Integer
        Dim count As Integer = Regex.Matches(word, "[aeiouy]+").Count
        If count > 1 AndAlso Regex.IsMatch(word, "[^aeiouy](e|ed|es)$") AndAlso Not Regex.IsMatch(word, "(le|ted|ded|ses|zes|xes|ces|ges|ches|shes)$") Then count -= 1
        Return Math.Max(count, 1)
    End Function

    Private Function FormatFigure(ByVal value As Double) As String
        Return value.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The summary: line texts and spacing match the searches in RightWriterForm.SummaryPage.vb.
    ''' </summary>
    Private Sub WriteSummary(ByVal out As StringBuilder)
        Dim newLine As String = vbCrLf
        Dim perSentence As Double = words / Math.Max(sentences, 1)
        Dim perWord As Double = syllables / Math.Max(words, 1)
        Dim grade As Double = 0.39 * perSentence + 11.8 * perWord - 15.59
        Dim ease As Double = 206.835 - 1.015 * perSentence - 84.6 * perWord
        Dim fog As Double = 0.4 * (perSentence + 100.0 * complex / Math.Max(words, 1))
        If words = 0 Then grade = 0 : ease = 0
        Dim strength As Double = (sentences - weakCount) / Math.Max(sentences, 1)
        Dim descriptive As Double = 10.0 * modifiers / Math.Max(words, 1)
        Dim jargonIndex As Double = 10.0 * jargon / Math.Max(words, 1)

        out.Append(newLine & "READABILITY INDEX: " & FormatFigure(grade) & newLine & newLine)
        out.Append("The Flesch Index for this document is : " & FormatFigure(ease) & newLine)
        out.Append("The Fog Index for this document is : " & FormatFigure(fog) & newLine)
        out.Append("Total number of words : " & CStr(words) & newLine)
        out.Append("Number of different words : " & CStr(distinct.Count) & newLine)
        out.Append("Number of sentences : " & CStr(sentences) & newLine)
        out.Append("Number of paragraphs : " & CStr(paragraphs) & newLine)
        out.Append("Average words per sentence : " & FormatFigure(perSentence) & newLine)
        out.Append("Average syllables per word : " & FormatFigure(perWord) & newLine)
        out.Append("Average letters per word : " & FormatFigure(letters / Math.Max(words, 1)) & newLine)
        out.Append("Words of three or more syllables : " & CStr(complex) & newLine)
        out.Append("Sentences over " & CStr(longLimit) & " words : " & CStr(longCount) & newLine & newLine)

        ' Strength: the share of sentences without a long, wordy, passive or replaceable marker.
        ' The comment holds one colon, and the recommendations after it contain no hyphen.
        out.Append("STRENGTH INDEX: " & FormatFigure(strength) & newLine & newLine)
        out.Append("WEAK" & New String(" "c, 43) & "STRONG" & newLine & newLine)
        Dim advice As New List(Of String)
        If longCount > 0 Then advice.Add("Use shorter sentences.")
        If passiveCount > 0 Then advice.Add("Use the active voice.")
        If wordyCount > 0 Then advice.Add("Use fewer wordy phrases.")
        If replaceCount > 0 Then advice.Add("Use simpler words.")
        If advice.Count = 0 Then
            out.Append("The writing is direct and strong." & newLine)
        Else
            out.Append("The writing can be made stronger by these changes:" & newLine)
            For Each item As String In advice
                out.Append("  - " & item & newLine)
            Next
        End If

        out.Append(newLine & "DESCRIPTIVE INDEX: " & FormatFigure(descriptive) & newLine & newLine)
        out.Append("TERSE  | ------------ NORMAL ------------ |     WORDY" & newLine & newLine)
        If descriptive < 0.2 Then
            out.Append("The writing is terse. Adjectives and adverbs could make the meaning clearer." & newLine)
        ElseIf descriptive > 0.9 Then
            out.Append("The writing is wordy. Remove adjectives and adverbs that add little meaning." & newLine)
        Else
            out.Append("The use of adjectives and adverbs is within the normal range." & newLine)
        End If

        out.Append(newLine & "JARGON INDEX: " & FormatFigure(jargonIndex) & newLine & newLine)

        ' Numbered lines with one period after the number and one at the end. The last line ends
        ' with a bare line feed, because the program splits this block at carriage returns and a
        ' piece holding only a line feed would become an empty item.
        Dim advise As New List(Of String)
        Dim mostFirst As String = ""
        For Each pair As KeyValuePair(Of String, Integer) In firstWords
            If mostFirst = "" OrElse pair.Value > firstWords(mostFirst) Then mostFirst = pair.Key
        Next
        If sentences >= 3 AndAlso firstWords(mostFirst) * 3 > sentences Then advise.Add("Many sentences begin with the word """ & mostFirst & """; vary the first words of your sentences.")
        If perSentence > longLimit * 0.8 Then advise.Add("The average sentence is long; break long sentences into shorter ones.")
        If sentences >= 3 AndAlso perSentence < 8 Then advise.Add("The sentences are short; combine some of them to improve the flow.")
        If sentences >= 4 AndAlso lengths.FindAll(Function(length) Math.Abs(length - perSentence) <= 3).Count * 5 >= sentences * 4 Then advise.Add("Most sentences have about the same length; vary their length.")
        If passiveCount * 4 > sentences Then advise.Add("Many sentences use the passive voice; rewrite them in the active voice.")
        If advise.Count = 0 Then advise.Add("The sentence structure needs no changes.")
        out.Append("SENTENCE STRUCTURE RECOMMENDATIONS:")
        For index As Integer = 0 To advise.Count - 1
            out.Append(newLine & "   " & CStr(index + 1) & ". " & advise(index))
        Next
        out.Append(vbLf & "<< WORDS TO REVIEW >>" & newLine & newLine)

        out.Append("As you review each word, consider its effect on the reader." & newLine)
        For index As Integer = 0 To review.Count - 1
            out.Append("   " & CStr(index + 1) & ". " & review(index) & newLine)
        Next
        out.Append("<< END OF WORDS TO REVIEW LIST >>" & newLine)
    End Sub

End Module
