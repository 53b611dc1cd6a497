''' <summary>
''' Keeps one note per book and chapter in Note.dat, a Jet database under brariren\ and the folder
''' named by folderpath(1), which EncryptFile.unlock keeps scrambled. Each method toggles the file
''' before opening it and toggles it again after closing, in the Catch as well, because the XOR
''' undoes itself. This assumes the file starts out scrambled. The row key is the current
''' BibleChapterandVerseInfo book and chapter, passed through Val into the query. SaveNote inserts a
''' row or overwrites the existing one, deletenote removes it, and LoadNote returns its text. Errors
''' are swallowed and never reach the caller.
''' </summary>
Public Module Note
    Public Sub SaveNote(ByVal str As String)
        Dim AdoCon As New ADODB.Connection
        Try

            Dim ConPath As String
            Dim adorecset As New ADODB.Recordset
            Dim strsql As String = String.Empty
            ConPath = String.Empty
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
            ConPath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat"
            AdoCon.Open(ConPath)
            strsql = " SELECT * FROM  Bible where ( Book =" & Val(BibleChapterandVerseInfo.Booknumber) & ") And ( Chapter =" & Val(BibleChapterandVerseInfo.Bookchapter) & " ) "
            ' A keyset cursor with optimistic locking is needed so RecordCount is
            ' real and the row can be edited in place.
            adorecset.Open(strsql, AdoCon, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If adorecset.RecordCount() = 0 Then

                adorecset.AddNew()
                adorecset.Fields("Book").Value = BibleChapterandVerseInfo.Booknumber
                adorecset.Fields("Chapter").Value = BibleChapterandVerseInfo.Bookchapter
                adorecset.Fields("Note").Value = str
                adorecset.Update()
            Else
                adorecset.Fields("Book").Value = BibleChapterandVerseInfo.Booknumber
                adorecset.Fields("Chapter").Value = BibleChapterandVerseInfo.Bookchapter
                adorecset.Fields("Note").Value = str
                adorecset.Update()
            End If
            adorecset.Close()
            AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
        Catch ex As Exception
            ' Closes the file and re-applies the XOR so a failure after the file was opened does
            ' not leave it held or readable.
            If AdoCon.State = ADODB.ObjectStateEnum.adStateOpen Then AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
        End Try


    End Sub
    Public Sub deletenote()
        Dim AdoCon As New ADODB.Connection
        Try

            Dim ConPath As String
            Dim adorecset As New ADODB.Recordset
            Dim strsql As String = String.Empty
            ConPath = String.Empty
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
            ConPath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat"
            AdoCon.Open(ConPath)
            strsql = " Delete * FROM  Bible where ( Book =" & Val(BibleChapterandVerseInfo.Booknumber) & ") And ( Chapter =" & Val(BibleChapterandVerseInfo.Bookchapter) & " ) "
            adorecset.Open(strsql, AdoCon, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
        Catch ex As Exception
            If AdoCon.State = ADODB.ObjectStateEnum.adStateOpen Then AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
        End Try


    End Sub
    Public Function LoadNote() As String
        LoadNote = ""
        Dim AdoCon As New ADODB.Connection
        Try
            ' Returns "" when the chapter has no note, when the note is empty (null) and on any
            ' error, so callers cannot tell these apart.
            LoadNote = ""
            Dim ConPath As String
            Dim adorecset As New ADODB.Recordset
            Dim strsql As String = String.Empty
            ConPath = String.Empty
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
            ConPath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat"
            AdoCon.Open(ConPath)
            strsql = " SELECT * FROM  Bible where ( Book =" & Val(BibleChapterandVerseInfo.Booknumber) & ") And ( Chapter =" & Val(BibleChapterandVerseInfo.Bookchapter) & " )  "
            adorecset.Open(strsql, AdoCon, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If adorecset.RecordCount() = 0 Then

            Else

                LoadNote = adorecset.Fields("Note").Value
            End If
            adorecset.Close()
            AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
        Catch ex As Exception
            ' As in SaveNote: the file is closed and scrambled again.
            If AdoCon.State = ADODB.ObjectStateEnum.adStateOpen Then AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\Note.dat")
        End Try
    End Function
End Module
