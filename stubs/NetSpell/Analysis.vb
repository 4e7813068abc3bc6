' Stand-in for NetSpell's Analysis namespace, written from its callers in this repo because no
' package registry here serves NetSpell. RightWriterForm.vb imports it; it holds only how Spelling
' splits the text into words.
Namespace Analysis
    Public Class TextWords
        ''' <summary>
        ''' Letters and digits, with apostrophes inside a word (can't).
        ''' </summary>
        Public Shared ReadOnly Pattern As New Regex("[\p{L}\p{Nd}]+(?:'\p{L}+)*")
    End Class
End Namespace
