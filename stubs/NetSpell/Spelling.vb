' Stand-in for NetSpell's Spelling component, written from its callers in this repo because no
' package registry here serves NetSpell. It walks through Text one misspelled word at a time
' (asking Dictionary) and applies the replacements to Text.
Public Class Spelling
    Inherits Component

    Private ReadOnly ignored As New List(Of String)
    Private _text As String = ""
    Private _currentWord As String = ""
    Private _wordIndex As Integer
    ' Where SpellCheck starts looking: the current word until it is passed or replaced.
    Private position As Integer

    Public Sub New()
    End Sub

    Public Sub New(container As IContainer)
        container.Add(Me)
    End Sub

    Public Property Dictionary As Global.NetSpell.SpellChecker.Dictionary.WordDictionary
    ' When True, words that mix digits with letters (such as "mp3") pass unchecked.
    Public Property AllowNumberWithLetters As Boolean
    ' The most suggestions that Suggest offers.
    Public Property ConsiderationRange As Integer = 500

    ' The text being corrected; setting it starts the walk again from its beginning.
    Public Property Text As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = If(value, "")
            position = 0
            _currentWord = ""
        End Set
    End Property

    Public ReadOnly Property CurrentWord As String
        Get
            Return _currentWord
        End Get
    End Property

    ' Finds the next misspelled word (the current one again if it still fails); False at the end.
    Public Function SpellCheck() As Boolean
        Dim m = Analysis.TextWords.Pattern.Match(_text, position)
        Do While m.Success
            If Not Passes(m.Value) Then
                _currentWord = m.Value
                _wordIndex = m.Index
                position = m.Index
                Return True
            End If
            m = m.NextMatch()
        Loop
        _currentWord = ""
        position = _text.Length
        Return False
    End Function

    Private Function Passes(word As String) As Boolean
        If Not word.Any(AddressOf Char.IsLetter) Then Return True
        If AllowNumberWithLetters AndAlso word.Any(AddressOf Char.IsDigit) Then Return True
        Return ignored.Contains(word) OrElse Dictionary.Contains(word)
    End Function

    Public Function Suggest(word As String) As List(Of String)
        Return Dictionary.Suggest(word).Take(ConsiderationRange).ToList()
    End Function

    Public Sub IgnoreWord()
        position = _wordIndex + _currentWord.Length
    End Sub

    Public Sub IgnoreAllWord()
        ignored.Add(_currentWord)
        IgnoreWord()
    End Sub

    Public Sub ReplaceWord(newWord As String)
        _text = _text.Substring(0, _wordIndex) & newWord & _text.Substring(_wordIndex + _currentWord.Length)
        position = _wordIndex + newWord.Length
    End Sub

    ' Replaces every whole-word occurrence of the current word in the text.
    Public Sub ReplaceAllWord(newWord As String)
        Dim same As New Regex("(?<![\p{L}\p{Nd}])" & Regex.Escape(_currentWord) & "(?![\p{L}\p{Nd}])")
        Dim before = same.Replace(_text.Substring(0, _wordIndex), Function(m) newWord)
        _text = before & same.Replace(_text.Substring(_wordIndex), Function(m) newWord)
        position = before.Length + newWord.Length
    End Sub
End Class
