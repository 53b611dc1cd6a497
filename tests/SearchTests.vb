Imports System.IO
Imports Xunit

''' <summary>
''' What the search, the compare view and the verse viewer rest on outside the windows: the text
''' normalising of PersianChar, the book names the search range and the viewer read back, and the
''' parallel-table helpers of CreateParallelTableB.
''' </summary>
Public Class SearchTests
    <Fact>
    Public Sub RemovestrDropsMarksAndUnifiesLettersAndSpaces()
        ' What Searchbtm_Click splits into words: marks and hamza go, Arabic kaf, yeh, teh marbuta
        ' and waw-hamza become the Persian letters, punctuation becomes one space.
        Dim typed As String = "كِتابُ مقدّسٌ، ملكوتِ خداي; رؤيا.شهرة «نور» 'است' جزء"
        Assert.Equal("کتاب مقدس ملکوت خدای رویا شهره نور است جز", PersianChar.removestr(typed))
        Assert.Equal({"کتاب", "مقدس", "ملکوت"}, Split(PersianChar.removestr(typed), " ").Take(3))
    End Sub

    <Fact>
    Public Sub ChangeWordUnifiesLettersAndJoinsLines()
        ' What a search hit and the verse panes show: Persian letters, no tatweel, "ه‌ها" with a
        ' zero-width non-joiner, the verse on one line.
        Dim stored As String = "كلمـه ها ي نامههای" & vbCrLf & "خانهها"
        Assert.Equal("کلمه ها ی نامه" & ChrW(&H200C) & "هایخانه" & ChrW(&H200C) & "ها", PersianChar.ChangeWord(stored))
    End Sub

    <Fact>
    Public Sub ParallelHelpersReadVerseCountAndColumnsAndLockTheFileAgain()
        BibleChapterandVerseInfo.BibleBookInfo()
        Dim file As String = Path.Combine(NewFolder(), "t.bem")
        MakeBible(file, "Test", "r", {43, 3, 16, "Love"}, {43, 3, 17, "Sent"}, {43, 3, 18, "Believe"}, {43, 4, 1, "Next"})
        Dim locked As Byte() = IO.File.ReadAllBytes(file)
        Dim john As String = BibleChapterandVerseInfo.NameBook_Fa(43)

        Assert.Equal(3, CreateParallelTableB.NumberOfVerse("2", file, john, "3"))
        Assert.Equal(3, CreateParallelTableB.NumberOfVerse("2", file, "43", "3"))
        Assert.Equal({"Sent", "43", "3", "17", john}, {0, 1, 2, 3, 4}.Select(Function(c) CreateParallelTableB.readerverse2(c, "2", file, john, "3", 17)))
        Assert.Equal(BibleChapterandVerseInfo.NameBook_EN(43), CreateParallelTableB.readerverse2(4, "1", file, john, "3", 17))
        ' A verse or a book the translation lacks gives "" and no rows.
        Assert.Equal("", CreateParallelTableB.readerverse2(0, "2", file, john, "3", 40))
        Assert.Equal(0, CreateParallelTableB.NumberOfVerse("2", file, "no book", "3"))
        Assert.Equal(locked, IO.File.ReadAllBytes(file))
    End Sub
End Class
