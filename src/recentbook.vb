''' <summary>
''' Appends the current book, chapter and verse from BibleChapterandVerseInfo as a new row of the
''' Recent table. That table lives inside markup.dat, the same scrambled file the markup module
''' uses. The file is toggled by EncryptFile.unlock before it is opened and again in the Finally.
''' There is no duplicate check, so every call adds another row, even for a position already stored.
''' </summary>
Module RecentBook
    Public Sub SaveRecent()

        Dim AdoCon As New ADODB.Connection
        Dim ConPath As String
        Dim adorecset As New ADODB.Recordset
        Dim strsql As String = String.Empty
        ConPath = String.Empty

        ' The Finally closes the file and makes the second toggle even when the save fails; the
        ' error still goes to the caller.
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat")
        ConPath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat"

        Try
            AdoCon.Open(ConPath)
            strsql = " SELECT * FROM  Recent "
            adorecset.Open(strsql, AdoCon, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            adorecset.AddNew()
            adorecset.Fields("book").Value = BibleChapterandVerseInfo.Booknumber
            adorecset.Fields("chapter").Value = BibleChapterandVerseInfo.Bookchapter
            adorecset.Fields("Verse").Value = BibleChapterandVerseInfo.Versenumber
            adorecset.Update()
            adorecset.Close()
        Finally
            If AdoCon.State = ADODB.ObjectStateEnum.adStateOpen Then AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat")
        End Try

    End Sub

End Module
