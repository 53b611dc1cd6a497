' Lists the books, chapters and note text stored in a notes database file, and lets the user
' delete the notes of one chapter. Loading fills the book list. Choosing a book fills the chapter
' list, and choosing a chapter shows that chapter's notes. Every database step opens its own Jet
' OLE DB connection to the same file. EncryptFile.unlock is called on that file before opening and
' again after closing, on both the success and the Catch paths, so the calls stay paired. The
' lastbook field carries the chosen book from the selection handler to the refresh that follows a
' delete.
Imports System.Windows
Imports ADODB


''' <summary>
''' Interaction logic for NoteList.xaml
''' </summary>
Public Class NoteList


    Private Sub NoteList_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles MyBase.Loaded
        ' BibleBookInfo is called before ReadExportNote performs any NameBook_Fa lookup.
        BibleChapterandVerseInfo.BibleBookInfo()
        ReadExportNote()
    End Sub
    Private Sub ReadExportNote()
        Dim Connection As ADODB.Connection
        Dim ReadFieldValue As ADODB.Recordset
        Dim SqlExportReadFiled As String
        Dim myopen As String
        ' The list is cleared first, so a reload after a delete rebuilds it instead of appending
        ' duplicates.
        NoteBook.Items.Clear()
        Connection = New ADODB.Connection()
        ReadFieldValue = New ADODB.Recordset
        SqlExportReadFiled = String.Empty
        myopen = String.Empty
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
        Try
            myopen = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat"
            Connection.Open(myopen)
            SqlExportReadFiled = " SELECT DISTINCT Book  FROM  Bible"
            ' A keyset cursor makes RecordCount report the real row count, which the For loop
            ' depends on. For example, notes in three books give RecordCount 3 and three list
            ' items. With no rows the loop body never runs.
            ReadFieldValue.Open(SqlExportReadFiled, Connection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            For count As Integer = 1 To ReadFieldValue.RecordCount
                ' Stored book numbers are shown through NameBook_Fa. The other handlers use
                ' selectbooknumber_FA to turn the chosen item back into the number used in the
                ' Book filter.
                NoteBook.Items.Add(BibleChapterandVerseInfo.NameBook_Fa(CInt(ReadFieldValue.Fields("Book").Value)))
                ReadFieldValue.MoveNext()
            Next
            ReadFieldValue.Close()
            Connection.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
        Catch ex As Exception
            ' An unreadable file leaves the list empty; it is closed and scrambled again.
            If Connection.State = ADODB.ObjectStateEnum.adStateOpen Then Connection.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
        End Try
    End Sub
    Private Sub NoteBook_SelectionChanged(sender As System.Object, e As Controls.SelectionChangedEventArgs) Handles NoteBook.SelectionChanged
        AddNoteChapter(BibleChapterandVerseInfo.selectbooknumber_FA(NoteBook.SelectedItem))
        ' lastbook is set only after the chapter list is filled. DeleteNoteText later reads it to
        ' refresh that list.
        lastbook = BibleChapterandVerseInfo.selectbooknumber_FA(NoteBook.SelectedItem)
    End Sub
    ''' <summary>
    ''' bookNo is the book number as stored in the Book column.
    ''' </summary>
    Private Sub AddNoteChapter(ByVal bookNo As Byte)
        Try
            NoteChapter.Items.Clear()
            Dim Connection = New ADODB.Connection
            Dim rs = New ADODB.Recordset
            Dim tempsql As String
            Dim myopen As String
            tempsql = String.Empty
            myopen = String.Empty
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
            myopen = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat"
            Connection.Open(myopen)
            ' The query selects every row of the book without DISTINCT, so the list gets one entry
            ' per row. A chapter with two note rows is listed twice.
            tempsql = " SELECT * FROM  Bible where ( Book = " & bookNo & ")"
            rs.Open(tempsql, Connection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            For count As Integer = 1 To rs.RecordCount
                NoteChapter.Items.Add(rs.Fields("Chapter").Value)
                rs.MoveNext()
            Next
            rs.Close()
            Connection.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
        Catch ex As Exception
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
        End Try


    End Sub
    Private Sub NoteChapter_SelectionChanged(sender As System.Object, e As Controls.SelectionChangedEventArgs) Handles NoteChapter.SelectionChanged
        showNote()
    End Sub
    Private Sub showNote()
        Try
            Me.NoteText.Blocks.Clear()
            Dim Connection = New ADODB.Connection
            Dim rs = New ADODB.Recordset
            Dim tempsql As String
            Dim myopen As String
            tempsql = String.Empty
            myopen = String.Empty
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
            myopen = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat"
            Connection.Open(myopen)
            ' The book filter comes from the selected book name and the chapter filter from the
            ' selected chapter item. The result is only the rows of that one chapter.
            tempsql = " SELECT * FROM  Bible where ( Book =" & BibleChapterandVerseInfo.selectbooknumber_FA(NoteBook.SelectedItem) & ")" & " And " & "( Chapter =" & NoteChapter.SelectedItem & " ) "
            rs.Open(tempsql, Connection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            For count As Integer = 1 To rs.RecordCount
                ' Each matching row becomes its own paragraph. A DBNull Note makes CStr throw, so
                ' control lands in the Catch, and any paragraphs already added stay in place.
                Me.NoteText.Blocks.Add(New System.Windows.Documents.Paragraph(New System.Windows.Documents.Run(CStr(rs.Fields("Note").Value))))
                rs.MoveNext()
            Next
            rs.Close()
            Connection.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
        Catch ex As Exception
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
        End Try
    End Sub
    Private Sub DeleteNoteText()
        Try
            Me.NoteText.Blocks.Clear()
            Dim Connection = New ADODB.Connection
            Dim rs = New ADODB.Recordset
            Dim tempsql As String
            Dim myopen As String
            tempsql = String.Empty
            myopen = String.Empty
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
            myopen = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat"
            Connection.Open(myopen)
            ' Every row for the selected book and chapter is removed. rs.Open simply executes the
            ' statement, and the same recordset is then reused for the following Select.
            tempsql = " Delete * FROM  Bible where ( Book =" & BibleChapterandVerseInfo.selectbooknumber_FA(NoteBook.SelectedItem) & ")" & " And " & "( Chapter =" & NoteChapter.SelectedItem & " ) "
            rs.Open(tempsql, Connection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            tempsql = " Select * FROM  Bible where ( Book =" & BibleChapterandVerseInfo.selectbooknumber_FA(NoteBook.SelectedItem) & ")"
            rs.Open(tempsql, Connection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' If no rows remain for the book, the book list is rebuilt so the book drops out.
            ' Otherwise only the chapter list is rebuilt, using lastbook.
            If (rs.RecordCount = 0) Then
                rs.Close()
                Connection.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
                ReadExportNote()
                Exit Sub
            End If
            rs.Close()
            Connection.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
            AddNoteChapter(lastbook)

        Catch ex As Exception
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Note.dat")
        End Try
    End Sub

    Private Sub DeleteNote_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles DeleteNote.Click
        Dim answer As Byte

        Try
            ' A right-aligned, right-to-left Yes/No box is shown. Its MsgBoxResult is converted to
            ' Byte so the Select Case below can compare it against MsgBoxResult values.
            answer = CByte(MsgBox("با انتخاب این گزینه یادداشت" & ChrW(&H200C) & " نوشته شده توسط شما حذف خواهد شد. آیا مطمئن هستید ؟", MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم" & ChrW(&H200C) & "افزار مژده"))
            ' Only Yes deletes.
            Select Case (answer)
                Case MsgBoxResult.Yes
                    DeleteNoteText()
                Case MsgBoxResult.No

            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Holds the book number of the last book chosen in NoteBook. It stays zero until the first
    ''' selection.
    ''' </summary>
    Private lastbook As Byte

End Class
