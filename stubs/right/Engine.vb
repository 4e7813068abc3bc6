' Stand-in for the outside grammar and style analysis engine, which cannot be had. The program
' runs it as Data\right.exe /B test.txt test.out in its Data folder. It reads the input text and
' the style rules in RWCONFIG.DCT (General/Business values when that file is missing), writes the
' text back with a <<* N. ... *>> marker after each sentence for every rule the sentence breaks,
' and then a <<** SUMMARY **>> of figures computed from the text, in the layout that
' RightWriterForm.vb and RightWriterForm.3.vb parse.
Module Engine

    ' Words with a plainer substitute (rule 12).
    Private ReadOnly Simpler As New Dictionary(Of String, String) From {
        {"utilize", "use"}, {"utilise", "use"}, {"commence", "begin"}, {"terminate", "end"},
        {"facilitate", "help"}, {"endeavor", "try"}, {"purchase", "buy"}, {"approximately", "about"},
        {"demonstrate", "show"}, {"sufficient", "enough"}, {"assistance", "help"}, {"numerous", "many"},
        {"additional", "more"}, {"obtain", "get"}, {"subsequently", "later"}, {"individuals", "people"},
        {"initiate", "start"}, {"modify", "change"}, {"indicate", "show"}, {"inform", "tell"}}

    ' Phrases that say in several words what one or two would say (rule 7).
    Private Const WordyPattern As String = "\b(?:in order to|due to the fact that|at this point in time|in the event that|" &
        "for the purpose of|a large number of|in spite of the fact that|has the ability to|on a daily basis|" &
        "at the present time|in the near future|with regard to|it is important to note that)\b"

    ' A form of "be" followed by a past participle (rule 14).
    Private Const PassivePattern As String = "\b(?:am|is|are|was|were|be|been|being) (?:[a-z]{2,}ed|known|made|done|" &
        "given|taken|seen|written|shown|found|built|sent|told|held|kept|paid|brought|bought|chosen|spoken|broken|" &
        "driven|forgotten|hidden|sold)\b"

    Private ReadOnly JargonWords As New HashSet(Of String) From {
        "utilize", "leverage", "synergy", "paradigm", "proactive", "prioritize", "optimize", "finalize",
        "incentivize", "impactful", "actionable", "deliverable", "deliverables", "bandwidth", "stakeholder",
        "stakeholders", "mindshare", "inputted", "functionality"}

    ' Negative, often misused or colloquial words listed for review in the summary.
    Private ReadOnly ReviewWords As New HashSet(Of String) From {
        "never", "fail", "failure", "problem", "impossible", "unfortunately", "cannot", "irregardless",
        "literally", "basically", "actually", "very", "really", "stuff", "things", "got", "lots", "affect",
        "effect", "principal", "principle"}

    Private ReadOnly AdjectiveWords As New HashSet(Of String) From {
        "very", "quite", "good", "bad", "great", "new", "old", "big", "small", "large", "little", "high", "low"}

    Private LongLimit As Integer = 25
    Private FlagPassive As Boolean = True
    Private Words, Syllables, Complex, Letters, Sentences, Paragraphs, Modifiers, Jargon As Integer
    Private LongCount, PassiveCount, WordyCount, ReplaceCount, WeakCount As Integer
    Private ReadOnly Distinct As New HashSet(Of String)
    Private ReadOnly Review As New List(Of String)
    Private ReadOnly FirstWords As New Dictionary(Of String, Integer)
    Private ReadOnly Lengths As New List(Of Integer)

    Sub Main(args As String())
        Dim files As New List(Of String)
        For Each arg As String In args
            If Not arg.StartsWith("/") Then files.Add(arg)
        Next
        Dim inFile As String = If(files.Count > 0, files(0), "test.txt")
        Dim outFile As String = If(files.Count > 1, files(1), "test.out")

        If File.Exists("RWCONFIG.DCT") Then
            For Each line As String In File.ReadAllLines("RWCONFIG.DCT")
                Dim parts() As String = line.Split("="c)
                If line.StartsWith(";") OrElse parts.Length <> 2 Then Continue For
                Select Case parts(0).Trim().ToUpperInvariant()
                    Case "LONGSENTENCE" : LongLimit = CInt(parts(1).Trim())
                    Case "PASSIVE" : FlagPassive = parts(1).Trim().ToUpperInvariant() = "YES"
                End Select
            Next
        End If

        ' Each line is a paragraph. Sentences end at . ! or ? (with any closing quote or bracket)
        ' before a space, or at the end of the line; markers go straight after the sentence.
        Dim out As New StringBuilder()
        Dim pieces() As String = Regex.Split(File.ReadAllText(inFile), "(\r\n|\n|\r)")
        For i As Integer = 0 To pieces.Length - 1
            Dim line As String = pieces(i)
            If i Mod 2 = 1 Then
                out.Append(line)
                Continue For
            End If
            If line.Trim() <> "" Then Paragraphs += 1
            Dim pos As Integer = 0
            For Each sentence As Match In Regex.Matches(line, "\S.*?(?:[.!?]+[""')\]]*(?=\s|$)|$)")
                out.Append(line, pos, sentence.Index + sentence.Length - pos)
                pos = sentence.Index + sentence.Length
                out.Append(CheckSentence(sentence.Value))
            Next
            out.Append(line.Substring(pos))
        Next

        out.Append(vbCrLf & "<<** SUMMARY **>>" & vbCrLf)
        WriteSummary(out)
        File.WriteAllText(outFile, out.ToString())
    End Sub

    ' Counts the sentence's words and returns its markers, back to back.
    Private Function CheckSentence(sentence As String) As String
        Dim wordMatches As MatchCollection = Regex.Matches(sentence, "[A-Za-z]+(?:'[A-Za-z]+)*")
        If wordMatches.Count = 0 Then Return ""
        Sentences += 1
        Lengths.Add(wordMatches.Count)
        Dim first As String = wordMatches(0).Value.ToLowerInvariant()
        FirstWords(first) = If(FirstWords.ContainsKey(first), FirstWords(first), 0) + 1

        Dim marks As New StringBuilder()
        Dim seen As New HashSet(Of String)
        Dim weak As Boolean = False
        For Each w As Match In wordMatches
            Dim lw As String = w.Value.ToLowerInvariant()
            Dim syl As Integer = CountSyllables(lw)
            Words += 1
            Letters += w.Length
            Syllables += syl
            If syl >= 3 Then Complex += 1
            Distinct.Add(lw)
            If AdjectiveWords.Contains(lw) OrElse Regex.IsMatch(lw, "^(?!only$|family$|reply$|apply$|supply$|early$).{2,}(ly|ful|ous|ive|able|ible|less)$") Then Modifiers += 1
            Dim isJargon As Boolean = JargonWords.Contains(lw) OrElse (lw.EndsWith("wise") AndAlso lw.Length > 5 AndAlso lw <> "otherwise" AndAlso lw <> "likewise") OrElse Regex.IsMatch(w.Value, "^[A-Z]{2,}$")
            If isJargon Then Jargon += 1
            If (isJargon OrElse ReviewWords.Contains(lw)) AndAlso Not Review.Contains(lw) Then Review.Add(lw)
            If Simpler.ContainsKey(lw) AndAlso seen.Add(w.Value) Then
                Dim better As String = Simpler(lw)
                If Char.IsUpper(w.Value(0)) Then better = Char.ToUpper(better(0)) & better.Substring(1)
                marks.Append("<<* 12. REPLACE " & w.Value & " BY " & better & " *>>")
                ReplaceCount += 1
                weak = True
            End If
        Next
        For Each m As Match In Regex.Matches(sentence, WordyPattern, RegexOptions.IgnoreCase)
            If seen.Add(m.Value) Then marks.Append("<<* 7. WORDY: " & m.Value & " *>>")
            WordyCount += 1
            weak = True
        Next
        If FlagPassive Then
            For Each m As Match In Regex.Matches(sentence, PassivePattern, RegexOptions.IgnoreCase)
                If seen.Add(m.Value) Then marks.Append("<<* 14. PASSIVE VOICE: " & m.Value & " *>>")
                PassiveCount += 1
                weak = True
            Next
        End If
        If Regex.IsMatch(sentence, "(?<![A-Za-z'])i(?![A-Za-z'.])") Then marks.Append("<<* 9. CAPITALIZE: i *>>")
        For Each m As Match In Regex.Matches(sentence, "[A-Za-z]+ +[,;!?.]")
            If seen.Add(m.Value) Then marks.Append("<<* 10. SPACE BEFORE PUNCTUATION: " & m.Value & " *>>")
        Next
        For Each m As Match In Regex.Matches(sentence, "\b([A-Za-z]+)\s+\1\b", RegexOptions.IgnoreCase)
            If seen.Add(m.Groups(1).Value.ToLowerInvariant()) Then marks.Append("<<* 5. REPEATED WORD * " & m.Groups(1).Value & " *>>")
        Next
        If wordMatches.Count > LongLimit Then
            marks.Append("<<* 3. LONG SENTENCE: " & CStr(wordMatches.Count) & " WORDS *>>")
            LongCount += 1
            weak = True
        End If
        If weak Then WeakCount += 1
        Return marks.ToString()
    End Function

    ' Vowel groups, less a silent final e, ed or es.
    Private Function CountSyllables(word As String) As Integer
        Dim n As Integer = Regex.Matches(word, "[aeiouy]+").Count
        If n > 1 AndAlso Regex.IsMatch(word, "[^aeiouy](e|ed|es)$") AndAlso Not Regex.IsMatch(word, "(le|ted|ded|ses|zes|xes|ces|ges|ches|shes)$") Then n -= 1
        Return Math.Max(n, 1)
    End Function

    Private Function F(value As Double) As String
        Return value.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    ' The summary: line texts and spacing match the searches in RightWriterForm.3.vb.
    Private Sub WriteSummary(out As StringBuilder)
        Dim nl As String = vbCrLf
        Dim perSentence As Double = Words / Math.Max(Sentences, 1)
        Dim perWord As Double = Syllables / Math.Max(Words, 1)
        Dim grade As Double = 0.39 * perSentence + 11.8 * perWord - 15.59
        Dim ease As Double = 206.835 - 1.015 * perSentence - 84.6 * perWord
        Dim fog As Double = 0.4 * (perSentence + 100.0 * Complex / Math.Max(Words, 1))
        If Words = 0 Then grade = 0 : ease = 0
        Dim strength As Double = (Sentences - WeakCount) / Math.Max(Sentences, 1)
        Dim descriptive As Double = 10.0 * Modifiers / Math.Max(Words, 1)
        Dim jargonIndex As Double = 10.0 * Jargon / Math.Max(Words, 1)

        out.Append(nl & "READABILITY INDEX: " & F(grade) & nl & nl)
        out.Append("The Flesch Index for this document is : " & F(ease) & nl)
        out.Append("The Fog Index for this document is : " & F(fog) & nl)
        out.Append("Total number of words : " & CStr(Words) & nl)
        out.Append("Number of different words : " & CStr(Distinct.Count) & nl)
        out.Append("Number of sentences : " & CStr(Sentences) & nl)
        out.Append("Number of paragraphs : " & CStr(Paragraphs) & nl)
        out.Append("Average words per sentence : " & F(perSentence) & nl)
        out.Append("Average syllables per word : " & F(perWord) & nl)
        out.Append("Average letters per word : " & F(Letters / Math.Max(Words, 1)) & nl)
        out.Append("Words of three or more syllables : " & CStr(Complex) & nl)
        out.Append("Sentences over " & CStr(LongLimit) & " words : " & CStr(LongCount) & nl & nl)

        ' Strength: the share of sentences without a long, wordy, passive or replaceable marker.
        ' The comment holds one colon, and the recommendations after it contain no hyphen.
        out.Append("STRENGTH INDEX: " & F(strength) & nl & nl)
        out.Append("WEAK" & New String(" "c, 43) & "STRONG" & nl & nl)
        Dim advice As New List(Of String)
        If LongCount > 0 Then advice.Add("Use shorter sentences.")
        If PassiveCount > 0 Then advice.Add("Use the active voice.")
        If WordyCount > 0 Then advice.Add("Use fewer wordy phrases.")
        If ReplaceCount > 0 Then advice.Add("Use simpler words.")
        If advice.Count = 0 Then
            out.Append("The writing is direct and strong." & nl)
        Else
            out.Append("The writing can be made stronger by these changes:" & nl)
            For Each item As String In advice
                out.Append("  - " & item & nl)
            Next
        End If

        out.Append(nl & "DESCRIPTIVE INDEX: " & F(descriptive) & nl & nl)
        out.Append("TERSE  | ------------ NORMAL ------------ |     WORDY" & nl & nl)
        If descriptive < 0.2 Then
            out.Append("The writing is terse. Adjectives and adverbs could make the meaning clearer." & nl)
        ElseIf descriptive > 0.9 Then
            out.Append("The writing is wordy. Remove adjectives and adverbs that add little meaning." & nl)
        Else
            out.Append("The use of adjectives and adverbs is within the normal range." & nl)
        End If

        out.Append(nl & "JARGON INDEX: " & F(jargonIndex) & nl & nl)

        ' Numbered lines with one period after the number and one at the end. The last line ends
        ' with a bare line feed, because the program splits this block at carriage returns and a
        ' piece holding only a line feed would become an empty item.
        Dim advise As New List(Of String)
        Dim mostFirst As String = ""
        For Each pair As KeyValuePair(Of String, Integer) In FirstWords
            If mostFirst = "" OrElse pair.Value > FirstWords(mostFirst) Then mostFirst = pair.Key
        Next
        If Sentences >= 3 AndAlso FirstWords(mostFirst) * 3 > Sentences Then advise.Add("Many sentences begin with the word """ & mostFirst & """; vary the first words of your sentences.")
        If perSentence > LongLimit * 0.8 Then advise.Add("The average sentence is long; break long sentences into shorter ones.")
        If Sentences >= 3 AndAlso perSentence < 8 Then advise.Add("The sentences are short; combine some of them to improve the flow.")
        If Sentences >= 4 AndAlso Lengths.FindAll(Function(n) Math.Abs(n - perSentence) <= 3).Count * 5 >= Sentences * 4 Then advise.Add("Most sentences have about the same length; vary their length.")
        If PassiveCount * 4 > Sentences Then advise.Add("Many sentences use the passive voice; rewrite them in the active voice.")
        If advise.Count = 0 Then advise.Add("The sentence structure needs no changes.")
        out.Append("SENTENCE STRUCTURE RECOMMENDATIONS:")
        For i As Integer = 0 To advise.Count - 1
            out.Append(nl & "   " & CStr(i + 1) & ". " & advise(i))
        Next
        out.Append(vbLf & "<< WORDS TO REVIEW >>" & nl & nl)

        out.Append("As you review each word, consider its effect on the reader." & nl)
        For i As Integer = 0 To Review.Count - 1
            out.Append("   " & CStr(i + 1) & ". " & Review(i) & nl)
        Next
        out.Append("<< END OF WORDS TO REVIEW LIST >>" & nl)
    End Sub

End Module
