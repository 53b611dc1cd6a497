Module RecentBook
    Public Sub SaveRecent()

        Dim AdoCon As New ADODB.Connection
        Dim ConPath As String
        Dim adorecset As New ADODB.Recordset
        Dim strsql As String = String.Empty
        ConPath = String.Empty

        ' There is no Try here, so an exception between the two unlock calls stops the second
        ' toggle.
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat")
        ConPath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat"

        AdoCon.Open(ConPath)
        strsql = " SELECT * FROM  Recent "
        adorecset.Open(strsql, AdoCon, 1, 3)
        ' Adds a row on every call without checking for a match, so reading the same verse again
        ' adds another row.
        adorecset.AddNew()
        adorecset.Fields("book").Value = BibleChapterandVerseInfo.Booknumber
        adorecset.Fields("chapter").Value = BibleChapterandVerseInfo.Bookchapter
        adorecset.Fields("Verse").Value = BibleChapterandVerseInfo.Versenumber
        adorecset.Update()
        adorecset.Close()
        AdoCon.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat")

    End Sub

End Module
