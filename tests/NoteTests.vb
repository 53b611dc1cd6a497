Imports System.IO
Imports System.Text
Imports Xunit

''' <summary>
''' Chapter notes (Note.vb) on the shipped data\Note.dat and markups (markup.vb) on a markup.dat
''' made here, both in the test output folder; each file is put back as it was found.
''' </summary>
Public Class NoteTests
    ''' <summary>
    ''' The folder path ends with a separator, so a file name can be appended to it directly to get
    ''' the full path.
    ''' </summary>
    Private ReadOnly data As String = AppDomain.CurrentDomain.BaseDirectory & "brariren" & Path.DirectorySeparatorChar & "data" & Path.DirectorySeparatorChar

    Public Sub New()
        ' xUnit builds a new instance for each test, so the shared folder list is set to the same
        ' known value before every test runs.
        CheckFolderandFile.folderpath = {"bible", "data", "dictionary", "map", "sound", "movie", "crossreference", "Commentary", Nothing}
    End Sub

    ' Runs the test on the file, then puts the file's bytes back (or removes a file made here).
    Private Sub Keeping(ByVal file As String, ByVal test As Action)
        ' Takes a snapshot of the file's bytes, or Nothing when the test would be the one to
        ' create the file.
        Dim before As Byte() = If(IO.File.Exists(data & file), IO.File.ReadAllBytes(data & file), Nothing)
        Try
            test()
        Finally
            ' This runs in Finally, so the file is restored even when an assertion fails. A
            ' markup.dat that MakeDb made from nothing is deleted.
            If before Is Nothing Then IO.File.Delete(data & file) Else IO.File.WriteAllBytes(data & file, before)
        End Try
    End Sub

    Private Sub AssertLocked(ByVal file As String)
        ' A plain SQLite file begins with the ASCII header "SQLite format 3", so when the first
        ' six bytes differ, the file is in its locked form.
        Assert.NotEqual("SQLite", Encoding.ASCII.GetString(IO.File.ReadAllBytes(data & file), 0, 6))
    End Sub

    ' The rows of a locked file that a query gives, as "a,b,..." strings; the file stays locked.
    Private Function Rows(ByVal file As String, ByVal sql As String) As List(Of String)
        Dim found As New List(Of String)
        ' The same call both unlocks and relocks: this first call opens the file for reading, and
        ' the second one after Close locks it again.
        EncryptFile.unlock(data & file)
        Dim cn As New ADODB.Connection, rs As New ADODB.Recordset
        cn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & data & file)
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        For i = 1 To rs.RecordCount
            ' Joins the first two fields of each row, so every query must select at least two
            ' columns. For example, Book 43 and Note "second" give "43,second".
            found.Add(String.Join(",", Enumerable.Range(0, 2).Select(Function(k) rs.Fields(k).Value)))
            rs.MoveNext()
        Next
        cn.Close()
        EncryptFile.unlock(data & file)
        Return found
    End Function

    ''' <summary>
    ''' Note's save, load and delete act on whatever book and chapter are current in these shared
    ''' fields.
    ''' </summary>
    Private Sub Chapter(ByVal book As String, ByVal chapter As String)
        BibleChapterandVerseInfo.Booknumber = book
        BibleChapterandVerseInfo.Bookchapter = chapter
    End Sub

    <Fact>
    Public Sub SavedNoteComesBackForItsChapterOnly()
        Keeping("Note.dat",
            Sub()
                Chapter("43", "3")
                Note.SaveNote("God so loved")
                AssertLocked("Note.dat")
                Assert.Equal("God so loved", Note.LoadNote())
                AssertLocked("Note.dat")
                ' A different chapter of the same book and the same chapter of a different book
                ' both read as "", so a note belongs to the book and chapter pair.
                Chapter("43", "4")
                Assert.Equal("", Note.LoadNote())
                Chapter("1", "3")
                Assert.Equal("", Note.LoadNote())
                ' A chapter whose stored note is empty (null) reads as "" and leaves the file locked.
                Note.SaveNote(Nothing)
                Assert.Equal("", Note.LoadNote())
                AssertLocked("Note.dat")
                ' The Nothing saved for book 1 chapter 3 left the note of book 43 chapter 3
                ' untouched.
                Chapter("43", "3")
                Assert.Equal("God so loved", Note.LoadNote())
            End Sub)
    End Sub

    <Fact>
    Public Sub SecondSaveReplacesTheNoteAndDeleteRemovesIt()
        Keeping("Note.dat",
            Sub()
                Chapter("43", "3")
                Note.SaveNote("first")
                Note.SaveNote("second")
                ' A single row after two saves shows that a save replaces the chapter's note
                ' instead of adding a second row.
                Assert.Equal({"43,second"}, Rows("Note.dat", "SELECT Book, Note FROM Bible"))
                Note.deletenote()
                AssertLocked("Note.dat")
                Assert.Empty(Rows("Note.dat", "SELECT Book, Note FROM Bible"))
            End Sub)
    End Sub

    Private Sub WithMarkup(ByVal test As Action)
        Keeping("markup.dat",
            Sub()
                ' Replaces markup.dat with a fresh, locked file that has only the Overlay table,
                ' and Keeping restores the shipped file afterwards.
                MakeDb(data & "markup.dat", "CREATE TABLE Overlay (translatetab INTEGER, book INTEGER, chapter INTEGER, st INTEGER, en INTEGER, action TEXT)")
                test()
            End Sub)
    End Sub

    <Fact>
    Public Sub SameMarkupSavedTwiceKeepsOneRow()
        WithMarkup(
            Sub()
                markup.SaveMarkup(1, 43, 3, 4, 6, "Bold")
                markup.SaveMarkup(1, 43, 3, 4, 6, "Bold")
                AssertLocked("markup.dat")
                markup.SaveMarkup(1, 43, 3, 4, 6, "Italic")
                ' The repeated Bold save adds nothing, but Italic on the same range adds a row, so
                ' a duplicate must match the action too. ORDER BY fixes the row order.
                Assert.Equal({"4,Bold", "4,Italic"}, Rows("markup.dat", "SELECT st, action FROM Overlay ORDER BY action"))
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteMarkupRemovesOnlyMarkupsInsideTheRange()
        WithMarkup(
            Sub()
                markup.SaveMarkup(1, 43, 3, 4, 6, "Bold")
                markup.SaveMarkup(1, 43, 3, 3, 7, "Underline")
                markup.SaveMarkup(1, 43, 3, 2, 5, "Italic")
                ' Range 3 to 7 with inclusive ends covers Bold (4-6) and Underline (3-7). Italic
                ' (2-5) starts before 3, so it stays.
                markup.DeleteMarkup("1", 43, 3, 3, 7)
                AssertLocked("markup.dat")
                Assert.Equal({"2,Italic"}, Rows("markup.dat", "SELECT st, action FROM Overlay"))
            End Sub)
    End Sub
End Class
