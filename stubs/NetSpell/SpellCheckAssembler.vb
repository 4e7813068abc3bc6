' Stand-in for NetSpell's SpellCheckAssembler, written from its callers in this repo because no
' package registry here serves NetSpell. The program only hands it a Spelling, so that is all it holds.
Public Class SpellCheckAssembler
    Public Property Spell As Spelling
End Class
