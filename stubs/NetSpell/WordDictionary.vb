' Stand-in for NetSpell's WordDictionary, written from its callers in this repo because no package
' registry here serves NetSpell. It loads a Hunspell dictionary (DictionaryFile, with its .aff beside
' it, in DictionaryFolder) through WeCantSpell.Hunspell, and keeps the words the user adds in
' UserFile (same folder, one word a line).
Namespace Dictionary
    Public Class WordDictionary
        Inherits Component

        Private words As WeCantSpell.Hunspell.WordList

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property DictionaryFolder As String
        Public Property DictionaryFile As String = "en_US.dic"
        Public Property UserFile As String

        Public Sub Initialize()
            words = WeCantSpell.Hunspell.WordList.CreateFromFiles(Path.Combine(DictionaryFolder, DictionaryFile))
            Dim userPath As String = Path.Combine(DictionaryFolder, UserFile)
            If File.Exists(userPath) Then
                For Each word As String In File.ReadAllLines(userPath)
                    If word <> "" Then words.Add(word)
                Next
            End If
        End Sub

        Public Function Contains(ByVal word As String) As Boolean
            Return words.Check(word)
        End Function

        Public Function Suggest(ByVal word As String) As IEnumerable(Of String)
            Return words.Suggest(word)
        End Function

        ''' <summary>
        ''' Adds the word for good: to the loaded list and to the user file.
        ''' </summary>
        Public Sub Add(ByVal word As String)
            words.Add(word)
            File.AppendAllText(Path.Combine(DictionaryFolder, UserFile), word & Environment.NewLine)
        End Sub
    End Class
End Namespace
