Imports System.IO
Imports Xunit

''' <summary>
''' Commentaries found on disk, the cross-reference query of the related-verses pane, and the
''' cross-reference import (crfConvert, bindCRF).
''' </summary>
Public Class CommentaryTests
    ''' <summary>The shipped file as the build copies it beside the program (and the tests).</summary>
    Private Shared ReadOnly Shipped As String = Path.Combine(Path.GetDirectoryName(GetType(CommentaryTests).Assembly.Location), "brariren", "crossreference", "CrossReference.crf")

    ''' <summary>
    ''' fillSoftwareCommentary reads the info table of each file with the extension into
    ''' Commentaryfilename: Name becomes TabName, bibleinfo TabToolTip, language lan, type type and
    ''' verse haveaVerse.
    ''' </summary>
    <Fact>
    Public Sub FillSoftwareCommentaryReadsEachCommentarysInfo()
        Dim dir As String = NewFolder()
        MakeDb(Path.Combine(dir, "a.cem"), "CREATE TABLE info (Name TEXT, bibleinfo TEXT, language TEXT, type INTEGER, verse INTEGER)",
               "INSERT INTO info VALUES ('Chapters', 'about a', 'r', 2, 0)")
        MakeDb(Path.Combine(dir, "b.cem"), "CREATE TABLE info (Name TEXT, bibleinfo TEXT, language TEXT, type INTEGER, verse INTEGER)",
               "INSERT INTO info VALUES ('Verses', 'about b', 'l', 3, 1)")

        CheckFolderandFile.fillSoftwareCommentary(dir, ".cem", 4)

        ' The array is expected to hold three entries, but only the first two carry the files;
        ' sorting them by FileName keeps the check independent of the order the folder is listed
        ' in.
        Dim found = CheckFolderandFile.Commentaryfilename.Take(2).OrderBy(Function(c) c.FileName).ToArray()
        Assert.Equal(3, CheckFolderandFile.Commentaryfilename.Length)
        Assert.Equal({"Chapters", "Verses"}, found.Select(Function(c) c.TabName))
        Assert.Equal({"about a", "about b"}, found.Select(Function(c) c.TabToolTip))
        Assert.Equal({"r", "l"}, found.Select(Function(c) c.lan))
        Assert.Equal(New Byte() {2, 3}, found.Select(Function(c) c.type))
        Assert.Equal(New Byte() {0, 1}, found.Select(Function(c) c.haveaVerse))
    End Sub

    ''' <summary>
    ''' The statement that Addreference and Addreferenceforfiesttime (Main.References.vb) build for the
    ''' current place, run the same way; each row as "book:chapter:verse scripture".
    ''' </summary>
    Private Shared Function Related(ByVal cn As ADODB.Connection, ByVal book As String, ByVal chapter As String, ByVal verse As String) As List(Of String)
        ' These are the shared place fields the app's own queries read, so they stay set after the
        ' call; each string must convert with CInt or building the statement throws.
        BibleChapterandVerseInfo.Booknumber = book
        BibleChapterandVerseInfo.Bookchapter = chapter
        BibleChapterandVerseInfo.Versenumber = verse
        ' Book 43's references live in table Book43: the join keeps the Bible rows its crf columns
        ' point to, for rows whose src columns equal the place, ordered by source then target.
        Dim crfbookno = "Book" & BibleChapterandVerseInfo.Booknumber
        Dim ss = " SELECT bible.book as book, bible.Chapter as chapter, bible.verse as verse, bible.scripture as scripture FROM  Bible Inner Join   " & crfbookno & "  On " _
        & "  bible.book = " & crfbookno & ".crfbook and  bible.chapter = " & crfbookno & ".crfchapter and " _
        & " bible.verse = " & crfbookno & ".crfverse where " & " ( srcBook =" & CInt(BibleChapterandVerseInfo.Booknumber) & ")" & " And " & "( srcChapter =" &
         CInt(BibleChapterandVerseInfo.Bookchapter) & " ) " & " And " & "( srcVerse =" & CInt(BibleChapterandVerseInfo.Versenumber) & " )" &
      " order by " & crfbookno & ".srcBook , " & crfbookno & ".srcChapter" & " , " & crfbookno &
                    ".srcVerse, " & crfbookno & ".crfBook, " & crfbookno & ".crfChapter, " & crfbookno & ".crfVerse "
        Dim rs As New ADODB.Recordset
        ' A keyset cursor lets RecordCount give the real row count that drives the loop; a
        ' forward-only cursor reports -1 and the loop would read nothing.
        rs.Open(ss, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Dim rows As New List(Of String)
        For i = 1 To rs.RecordCount
            rows.Add(rs.Fields("Book").Value & ":" & rs.Fields("Chapter").Value & ":" & rs.Fields("Verse").Value & " " & rs.Fields("scripture").Value)
            rs.MoveNext()
        Next
        rs.Close()
        Return rows
    End Function

    ''' <summary>
    ''' A copy of the shipped CrossReference.crf, unlocked, and a connection to it.
    ''' </summary>
    Private Shared Function OpenShippedCopy(ByRef file As String) As ADODB.Connection
        ' Works on a copy in a new folder so the shipped file stays untouched; the path comes back
        ' by reference so callers can reopen the file later.
        file = Path.Combine(NewFolder(), "CrossReference.crf")
        IO.File.Copy(Shipped, file)
        EncryptFile.unlock(file)
        Dim cn As New ADODB.Connection
        ' The Jet 4.0 OLE DB provider exists only for 32-bit processes, so these tests need a
        ' 32-bit run.
        cn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & file)
        Return cn
    End Function

    <Fact>
    Public Sub ShippedCrossReferenceOpensWithATableForEveryBookAndNoRows()
        Dim file As String = Nothing
        Dim cn = OpenShippedCopy(file)
        ' Opening the query on each of Book1 to Book66 fails if a table is missing, and an empty
        ' result shows the shipped tables hold no reference from 1:1:1.
        For book = 1 To 66
            Assert.Empty(Related(cn, CStr(book), "1", "1"))
        Next
        cn.Close()
    End Sub

    <Fact>
    Public Sub AddreferenceQueryListsTheRelatedVersesInOrder()
        Dim file As String = Nothing
        Dim cn = OpenShippedCopy(file)
        ' Book43's columns run srcBook, srcChapter, srcVerse, crfBook, crfChapter, crfVerse;
        ' opening a Recordset on an INSERT just executes it.
        For Each statement In {"INSERT INTO Bible VALUES (1, 1, 1, 'In the beginning')", "INSERT INTO Bible VALUES (19, 33, 6, 'By the word')",
                         "INSERT INTO Bible VALUES (62, 4, 9, 'God sent')", "INSERT INTO Bible VALUES (43, 3, 17, 'not to condemn')",
                         "INSERT INTO Book43 VALUES (43, 3, 16, 62, 4, 9)", "INSERT INTO Book43 VALUES (43, 3, 16, 1, 1, 1)",
                         "INSERT INTO Book43 VALUES (43, 3, 16, 43, 3, 17)", "INSERT INTO Book43 VALUES (43, 3, 18, 19, 33, 6)",
                         "INSERT INTO Book1 VALUES (1, 1, 1, 19, 33, 6)"}
            Dim rs As New ADODB.Recordset
            rs.Open(statement, cn)
        Next

        ' For 43:3:16 the three matching Book43 rows point to 62:4:9, 1:1:1 and 43:3:17, and
        ' ordering by crfBook gives 1, 43, 62; the 43:3:18 row fails the srcVerse test.
        Assert.Equal({"1:1:1 In the beginning", "43:3:17 not to condemn", "62:4:9 God sent"}, Related(cn, "43", "3", "16"))
        Assert.Equal({"19:33:6 By the word"}, Related(cn, "1", "1", "1"))
        cn.Close()
    End Sub

    <Fact>
    Public Sub CrfConvertAddsOneRowForAVerseAndOneRowPerVerseOfARangeInOrOverChapters()
        BibleChapterandVerseInfo.BibleBookInfo()
        Dim file As String = Nothing
        Dim cn = OpenShippedCopy(file)
        ' The verses a range over chapters is read from.
        For Each verse In {"1, 1, 30", "1, 1, 31", "1, 2, 1", "1, 2, 2", "1, 2, 3"}
            Dim ins As New ADODB.Recordset
            ins.Open("INSERT INTO Bible VALUES (" & verse & ", '')", cn)
        Next
        ' Closed before crfConvert, which opens the file itself through the connection string
        ' conn.
        cn.Close()
        Dim conn = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & file

        ' Gen, Ps and John become books 1, 19 and 43; a single verse adds one row and returns an
        ' empty string.
        Assert.Equal("", CrossReferenceFunction.crfConvert("Gen.1.1", "John.1.1", conn))
        CrossReferenceFunction.crfConvert("Gen.1.1", "Ps.33.6-Ps.33.9", conn)
        ' Psalm 33:6-9 is expanded by number even though Bible holds no Psalm rows; the range over
        ' chapters yields 1:30, 1:31, 2:1 and 2:2 and stops before 2:3.
        CrossReferenceFunction.crfConvert("Gen.1.1", "Gen.1.30-Gen.2.2", conn)

        cn = New ADODB.Connection
        cn.Open(conn)
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT * FROM crossreference", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Dim rows As New List(Of String)
        For i = 1 To rs.RecordCount
            rows.Add(String.Join(".", Enumerable.Range(0, 6).Select(Function(f) CStr(rs.Fields.Item(f).Value))))
            rs.MoveNext()
        Next
        cn.Close()
        ' The SELECT has no ORDER BY, so the expected order, calls first and verses ascending,
        ' relies on the order Jet returns the rows in.
        Assert.Equal({"1.1.1.43.1.1", "1.1.1.19.33.6", "1.1.1.19.33.7", "1.1.1.19.33.8", "1.1.1.19.33.9",
                      "1.1.1.1.1.30", "1.1.1.1.1.31", "1.1.1.1.2.1", "1.1.1.1.2.2"}, rows)
    End Sub

    <Fact>
    Public Sub BindCRFGivesAVersesTextFromTheFirstTranslationAndLeavesItLocked()
        Dim root As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "brariren")
        ' Only the folders missing now are listed, so cleanup never removes folders that were
        ' already there.
        Dim made = {Path.Combine(root, "bible"), root}.Where(Function(d) Not Directory.Exists(d)).ToArray()
        Dim bible As String = Path.Combine(root, "bible", "crftest.bem")
        MakeBible(bible, "Test", "r", {1, 1, 1, "In the beginning"}, {1, 1, 2, "And the earth"}, {1, 2, 2, "Thus the heavens"})
        Dim locked = IO.File.ReadAllBytes(bible)
        CheckFolderandFile.folderpath = {"bible", "data", "dictionary", "map", "sound", "movie", "crossreference", "Commentary", Nothing}
        CheckFolderandFile.biblefilename = {New CheckFolderandFile.BibleFileDetail With {.FileName = "crftest.bem"}}
        Try
            ' Of the three verses made, 1:1:2 is returned, followed by a newline.
            Assert.Equal("And the earth" & vbNewLine, CrossReferenceFunction.bindCRF(1, 1, 2))
            Assert.Equal(locked, IO.File.ReadAllBytes(bible))
        Finally
            IO.File.Delete(bible)
            ' Where runs lazily, so the bible folder is deleted before root is tested for
            ' emptiness, which lets both go when the test made both.
            For Each d In made.Where(Function(f) Not Directory.EnumerateFileSystemEntries(f).Any())
                Directory.Delete(d)
            Next
        End Try
    End Sub
End Class
