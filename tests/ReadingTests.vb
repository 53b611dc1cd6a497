Imports System.IO
Imports Xunit

''' <summary>
''' Reading: book tables, the shipped booklist.dat behind the fast-access boxes, recent places in
''' markup.dat, the last place in bibleinfo.xml and the search pane's pinned state.
''' </summary>
Public Class ReadingTests
    Private Shared ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "brariren", "data")

    <Fact>
    Public Sub EveryBookNameShortNameAndEnglishNameGivesItsNumber()
        BibleChapterandVerseInfo.BibleBookInfo()

        For i As Byte = 1 To 66
            Assert.Equal(i, BibleChapterandVerseInfo.selectbooknumber_FA(NameBook_Fa(i)))
            Assert.Equal(i, BibleChapterandVerseInfo.selectbooknumber_FA_short(NameBook_Fa_Short(i)))
            Assert.Equal(i, BibleChapterandVerseInfo.selectbooknumber(NameBook_EN(i)))
        Next
        Assert.Equal(0, BibleChapterandVerseInfo.selectbooknumber_FA("Genesis"))
        Assert.Equal(0, BibleChapterandVerseInfo.selectbooknumber_FA_short("پیدایش"))
        Assert.Equal(0, BibleChapterandVerseInfo.selectbooknumber("Gen"))
    End Sub

    ''' <summary>
    ''' The list query of fillfastaccessbook() and of the verse viewer lists every book in canonical
    ''' order (the viewer steps and counts by list position). A search puts a matching row's name in
    ''' the box, the last one in fast access and the first one in the viewer, and the box is then
    ''' turned into a number through selectbooknumber_FA: every listed name and every key of a row
    ''' must give that row's book under both rules.
    ''' </summary>
    <Fact>
    Public Sub ShippedBooklistListsTheBooksInOrderAndEachNameAndKeyFindsItsBook()
        BibleChapterandVerseInfo.BibleBookInfo()
        Dim copy As String = Path.Combine(NewFolder(), "booklist.dat")
        File.Copy(Path.Combine(Data, "booklist.dat"), copy)
        EncryptFile.unlock(copy)
        Dim cn As New ADODB.Connection
        cn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & copy)

        Dim rs As New ADODB.Recordset
        rs.Open(" SELECT *  FROM  Info" & " where (BookSearch  LIKE '%" & Trim(";") & "%' ) ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Dim listed As New List(Of String)
        Dim keys As New List(Of String())
        For i = 1 To rs.RecordCount
            listed.Add(rs.Fields("BookName").Value)
            keys.Add(Split(rs.Fields("BookSearch").Value, ";"))
            rs.MoveNext()
        Next
        rs.Close()
        Assert.Equal(NameBook_Fa.Skip(1).Take(66), listed)

        Dim search = Function(str As String, lastWins As Boolean) As Byte
                         Dim cmd As New ADODB.Command
                         cmd.ActiveConnection = cn
                         cmd.CommandText = " SELECT *  FROM  Info" & " where (BookSearch  LIKE ? ) "
                         cmd.Parameters.Append(cmd.CreateParameter("BookSearch", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(Trim(str)) + 2, "%" & Trim(str) & "%"))
                         Dim found As New ADODB.Recordset
                         found.Open(cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                         Dim text As String = str
                         For i = 1 To found.RecordCount
                             If lastWins OrElse i = 1 Then text = found.Fields("BookName").Value
                             found.MoveNext()
                         Next
                         found.Close()
                         Return BibleChapterandVerseInfo.selectbooknumber_FA(Trim(text))
                     End Function
        For i As Byte = 1 To 66
            For Each key As String In keys(i - 1).Concat({listed(i - 1)})
                Assert.Equal(i, search(key, True))
                Assert.Equal(i, search(key, False))
            Next
        Next
        Assert.Equal(0, search("Genesis2", True))
        cn.Close()
    End Sub

    <Fact>
    Public Sub SaveRecentAddsARowThatTheRecentQueryReturnsFirst()
        Dim markup As String = Path.Combine(Data, "markup.dat")
        Dim shipped As Byte() = File.ReadAllBytes(markup)
        CheckFolderandFile.folderpath = {"bible", "data", "dictionary", "map", "sound", "movie", "crossreference", "Commentary", Nothing}
        Try
            For Each place In {({"1", "1", "1"}), ({"43", "3", "16"})}
                Booknumber = place(0) : Bookchapter = place(1) : Versenumber = place(2)
                RecentBook.SaveRecent()
            Next

            EncryptFile.unlock(markup)
            Dim cn As New ADODB.Connection
            cn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & markup)
            Dim rs As New ADODB.Recordset
            rs.Open(" SELECT Top 13 " & "* FROM recent ORDER BY ID DESC ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Assert.Equal(2, rs.RecordCount)
            ' Numbers, as Loadrecent's Str and NameBook_Fa(book) take them.
            Assert.Equal(New Object() {43, 3, 16}, {rs.Fields("book").Value, rs.Fields("chapter").Value, rs.Fields("Verse").Value})
            cn.Close()
            EncryptFile.unlock(markup)

            ' A file with no Recent table: the save fails and the file is left locked.
            MakeDb(markup, "CREATE TABLE Overlay (translatetab INTEGER, book INTEGER, chapter INTEGER, st INTEGER, en INTEGER, action TEXT)")
            Dim locked As Byte() = File.ReadAllBytes(markup)
            Assert.ThrowsAny(Of Exception)(Sub() RecentBook.SaveRecent())
            Assert.Equal(locked, File.ReadAllBytes(markup))
        Finally
            File.WriteAllBytes(markup, shipped)
        End Try
    End Sub

    ''' <summary>
    ''' A start reads the place (xmlReader), the close writes it (SaveversonExit), the next start
    ''' reads it back and keeps it, verse too; a missing or broken file gives John 3:16.
    ''' </summary>
    <Fact>
    Public Sub LastPlaceWrittenOnCloseIsReadAtStart()
        Try
            File.Delete("bibleinfo.xml")
            Booknumber = "1"
            SaveandLoad.xmlReader()
            Assert.Equal({"43", "3", "16"}, {Booknumber, Bookchapter, Versenumber})

            Booknumber = "40" : Bookchapter = "5" : Versenumber = "3"
            SaveandLoad.SaveversonExit()
            Versenumber = "1"
            ' As LoadWindowContent starts: the place is read, then the book tables are filled.
            SaveandLoad.xmlReader()
            BibleChapterandVerseInfo.BibleBookInfo()
            Assert.Equal({"40", "5", "3"}, {Booknumber, Bookchapter, Versenumber})
            Booknumber = "19" : Bookchapter = "23" : Versenumber = "1"
            SaveandLoad.SaveversonExit()
            Booknumber = "1" : Bookchapter = "1" : Versenumber = "1"
            SaveandLoad.xmlReader()
            Assert.Equal({"19", "23", "1"}, {Booknumber, Bookchapter, Versenumber})

            File.WriteAllText("bibleinfo.xml", "<Table><BibleHolder><book>40")
            SaveandLoad.xmlReader()
            Assert.Equal({"43", "3", "16"}, {Booknumber, Bookchapter, Versenumber})
            Booknumber = "2"
            SaveandLoad.SaveversonExit()
            SaveandLoad.xmlReader()
            Assert.Equal("2", Booknumber)
        Finally
            File.Delete("bibleinfo.xml")
        End Try
    End Sub

    <Fact>
    Public Sub PinnedStateOfTheSearchPaneRoundTrips()
        Dim file As String = Path.Combine(NewFolder(), "SearchPan.xml")
        Assert.Equal("False", SaveandLoad_BOTTOMTAB.xmlReaderbottom(file))
        SaveandLoad_BOTTOMTAB.SaveandLoadBOTTOMTAB(file, "True")
        Assert.Equal("True", SaveandLoad_BOTTOMTAB.xmlReaderbottom(file))
        SaveandLoad_BOTTOMTAB.SaveandLoadBOTTOMTAB(file, "False")
        Assert.Equal("False", SaveandLoad_BOTTOMTAB.xmlReaderbottom(file))
        IO.File.WriteAllText(file, "<BottumTab><tabStatus>")
        Assert.Equal("False", SaveandLoad_BOTTOMTAB.xmlReaderbottom(file))
        SaveandLoad_BOTTOMTAB.SaveandLoadBOTTOMTAB(file, "True")
        Assert.Equal("True", SaveandLoad_BOTTOMTAB.xmlReaderbottom(file))
    End Sub
End Class
