' Stand-in for NetSpell's Spelling component, written from its callers in this repo because no
' package registry here serves NetSpell. It walks through Text one misspelled word at a time
' (asking Dictionary) and applies the replacements to Text.
Public Class Spelling
    Inherits Component

    Private ReadOnly ignored As New List(Of String)
    Private checkedText As String = ""
    Private currentWordText As String = ""
    Private wordIndex As Integer
    ''' <summary>
    ''' Where SpellCheck starts looking: the current word until it is passed or replaced.
    ''' </summary>
    Private position As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Public Property Dictionary As Global.NetSpell.SpellChecker.Dictionary.WordDictionary
    ''' <summary>
    ''' When True, words that mix digits with letters (such as "mp3") pass unchecked.
    ''' </summary>
    Public Property AllowNumberWithLetters As Boolean
    ''' <summary>
    ''' The most suggestions that Suggest offers.
    ''' </summary>
    Public Property ConsiderationRange As Integer = 500

    ''' <summary>
    ''' The text being corrected; setting it starts the walk again from its beginning.
    ''' </summary>
    Public Property Text As String
        Get
            Return checkedText
        End Get
        Set(ByVal value As String)
            checkedText = If(value, "")
            position = 0
            currentWordText = ""
        End Set
    End Property

    Public ReadOnly Property CurrentWord As String
        Get
            Return currentWordText
        End Get
    End Property

    ''' <summary>
    ''' Finds the next misspelled word (the current one again if it still fails); False at the end.
    ''' </summary>
    Public Function SpellCheck() As Boolean
        Dim wordMatch As Match = Analysis.TextWords.Pattern.Match(checkedText, position)
        Do While wordMatch.Success
            If Not Passes(wordMatch.Value) Then
                currentWordText = wordMatch.Value
                wordIndex = wordMatch.Index
                position = wordMatch.Index
                Return True
            End If
            wordMatch = wordMatch.NextMatch()
        Loop
        currentWordText = ""
        position = checkedText.Length
        Return False
    End Function

    Private Function Passes(ByVal word As String) As Boolean
        If Not word.Any(AddressOf Char.IsLetter) Then Return True
        If AllowNumberWithLetters AndAlso word.Any(AddressOf Char.IsDigit) Then Return True
        Return ignored.Contains(word) OrElse Dictionary.Contains(word)
    End Function

    Public Function Suggest(ByVal word As String) As List(Of String)
        Return Dictionary.Suggest(word).Take(ConsiderationRange).ToList()
    End Function

    Public Sub IgnoreWord()
        position = wordIndex + currentWordText.Length
    End Sub

    Public Sub IgnoreAllWord()
        ignored.Add(currentWordText)
        IgnoreWord()
    End Sub

    Public Sub ReplaceWord(ByVal newWord As String)
        checkedText = checkedText.Substring(0, wordIndex) & newWord & checkedText.Substring(wordIndex + currentWordText.Length)
        position = wordIndex + newWord.Length
    End Sub

    ''' <summary>
    ''' Replaces every whole-word occurrence of the current word in the text.
    ''' </summary>
    Public Sub ReplaceAllWord(ByVal newWord As String)
        Dim same As New Regex("(?<![\p{L}\p{Nd}])" & Regex.Escape(currentWordText) & "(?![\p{L}\p{Nd}])")
        Dim before As String = same.Replace(checkedText.Substring(0, wordIndex), Function(occurrence) newWord)
        checkedText = before & same.Replace(checkedText.Substring(wordIndex), Function(occurrence) newWord)
        position = before.Length + newWord.Length
    End Sub
End Class
