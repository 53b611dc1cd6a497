''' <summary>
''' Normalizes Persian text through chains of string replacements, each applied to the whole string
''' in the order written. ChangeWord unifies letter forms, adds zero-width non-joiners before plural
''' suffixes and strips line breaks. removestr also drops diacritics and turns punctuation into
''' spaces. Neither method keeps state.
''' </summary>
Public Class PersianChar

    Public Shared Function ChangeWord(str As String) As String


        Dim strOriginal As String = str
        ' Arabic kaf and yeh become their Persian forms.
        str = Replace(str, "ك", "ک")
        str = Replace(str, "ي", "ی")
        str = Replace(str, "هٔ", "ة")
        str = Replace(str, "هٔ", "ة")
        str = Replace(str, "هٔ", "ة")
        str = Replace(str, "هٔ", "ة")
        str = Replace(str, "يٰ", "ی")
        str = Replace(str, "یٰ", "ی")
        str = Replace(str, "ؤ", "و")
        str = Replace(str, "'", "")
        str = Replace(str, "ـ", "")
        str = Replace(str, "ٰ", "")
        str = Replace(str, " ٔ", "ة")
        str = Replace(str, "ههای", "ه" & ChrW(&H200C) & "های")
        str = Replace(str, "هها", "ه" & ChrW(&H200C) & "ها")
        ' Line breaks vanish with no space added, joining the words around them.
        str = Replace(str, vbCrLf, "")
        str = Replace(str, Environment.NewLine, "")
        str = Replace(str, "\r", "").Replace("\n", "")
        str = Replace(str, "\r\n", "")
        str = Replace(str, ControlChars.CrLf, "")
        str = Replace(str, ControlChars.Lf, "")
        str = Replace(str, ControlChars.Cr, "")
        ' One pass only: three spaces become two and four become two.
        str = Replace(str, "  ", " ")

        Return str
    End Function

    Public Shared Function removestr(str As String) As String
        Dim strOriginal As String = str

        ' Strips diacritic marks, so vowelled and bare spellings match.
        str = Replace(str, "ً", "")
        str = Replace(str, "ٌ", "")
        str = Replace(str, "ٍ", "")
        str = Replace(str, "َ", "")
        str = Replace(str, "ُ", "")
        str = Replace(str, "ِ", "")
        str = Replace(str, "ّ", "")
        str = Replace(str, "ْ", "")
        str = Replace(str, "ٔ", "")
        str = Replace(str, "<", "")
        str = Replace(str, "ٰ", "")
        str = Replace(str, "ء", "")
        str = Replace(str, "ؤ", "و")
        str = Replace(str, "ة", "ه")
        str = Replace(str, "ك", "ک")
        str = Replace(str, "ي", "ی")
        str = Replace(str, "ۀ", "ه")
        str = Replace(str, "ة", "ه")
        str = Replace(str, "ك", "ک")
        str = Replace(str, "ي", "ی")
        str = Replace(str, "يٰ", "ی")
        str = Replace(str, "یٰ", "ی")
        str = Replace(str, "ؤ", "و")
        str = Replace(str, "'", "")
        str = Replace(str, "ـ", "")
        ' Punctuation becomes spaces, not nothing, so the words it separated stay apart.
        str = Replace(str, "،", " ")
        str = Replace(str, ",", " ")
        str = Replace(str, ";", " ")
        str = Replace(str, ".", " ")
        str = Replace(str, ":", " ")
        str = Replace(str, "«", " ")
        str = Replace(str, "»", " ")
        ' E.g. a comma followed by a space gives two spaces, which this collapses to one.
        str = Replace(str, "  ", " ")


        Return str
    End Function
End Class
