Module markup
    ''' <summary>
    ''' separated functions comment: if user add Markup to document or highlight a verse then this function save loc of these verses in "overlay" table 
    ''' </summary>
    ''' <param name="tabNumber">tab number of the translation, as a number (byte)</param>
    ''' <param name="Book">book number</param>
    ''' <param name="chapter">chapter number</param>
    ''' <param name="st">character offset in the chapter text where the marked range starts</param>
    ''' <param name="en">character offset in the chapter text where the marked range ends</param>
    ''' <param name="action">Type of Markup Addname of Function(1-n)as string(50) example "highlight"</param>
    ''' <remarks></remarks>
    Public Sub SaveMarkup(ByVal tabNumber As Byte, ByVal Book As Integer, ByVal chapter As Integer, ByVal st As Integer, ByVal en As Integer, ByVal action As String)


        Dim AdoCon As New ADODB.Connection
        Dim ConPath As String
        Dim adorecset As New ADODB.Recordset
        Dim strsql As String = String.Empty
        ConPath = String.Empty
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat")
        ConPath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat"
        Try
            AdoCon.Open(ConPath)
            ' Single quotes in action are doubled so the text stays one SQL string literal.
            strsql = " SELECT * FROM  Overlay where ( translatetab =" & tabNumber & ") And ( book =" & Book & ") And ( chapter =" & chapter & ") And ( st =" & st & ") And ( en =" & en & ") And ( action ='" & Replace(action, "'", "''") & "' ) "
            adorecset.Open(strsql, AdoCon, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' A row is added only when all six columns match nothing, so saving the same markup
            ' twice stores one row.
            If adorecset.RecordCount = 0 Then
                adorecset.AddNew()
                adorecset.Fields("translatetab").Value = tabNumber
                adorecset.Fields("book").Value = Book
                adorecset.Fields("chapter").Value = chapter
                adorecset.Fields("st").Value = st
                adorecset.Fields("en").Value = en
                adorecset.Fields("action").Value = action
                adorecset.Update()
            End If
            adorecset.Close()
        Finally
            ' Closed and locked again even when the save fails; the error goes to the caller.
            If AdoCon.State = ADODB.ObjectStateEnum.adStateOpen Then AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat")
        End Try

    End Sub
    ''' <summary>
    ''' this function remove verse to Overlay Table if the different user select Remove command function
    ''' </summary>
    ''' <param name="tabNumber">tab number of the translation, as text</param>
    ''' <param name="Book">book number</param>
    ''' <param name="chapter">chapter number</param>
    ''' <param name="st">character offset in the chapter text where the range starts</param>
    ''' <param name="en">character offset in the chapter text where the range ends</param>
    ''' <remarks></remarks>
    Public Sub DeleteMarkup(ByVal tabNumber As String, ByVal Book As Integer, ByVal chapter As Integer, ByVal st As Integer, ByVal en As Integer)

        Dim AdoCon As New ADODB.Connection
        Dim ConPath As String
        Dim adorecset As New ADODB.Recordset
        Dim strsql As String = String.Empty
        ConPath = String.Empty
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat")
        ConPath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat"
        Try
            AdoCon.Open(ConPath)
            ' Removes every markup of any action whose range lies inside st..en. For example st=3,
            ' en=7 removes 4-6 but not 2-5.
            strsql = " Delete * FROM  Overlay where ( translatetab =" & Val(tabNumber) & ") And ( book =" & Book & ") And ( chapter =" & chapter & ") And ( st >=" & st & ") And ( en <=" & en & ")"
            adorecset.Open(strsql, AdoCon, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Finally
            If AdoCon.State = ADODB.ObjectStateEnum.adStateOpen Then AdoCon.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(1) & "\markup.dat")
        End Try

    End Sub
End Module
