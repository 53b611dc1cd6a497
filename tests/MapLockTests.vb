Imports System.IO
Imports ADODB
Imports Xunit

''' <summary>
''' The XOR lock and the content lock tool over it; the SQL of the map window on index.idx and of
''' the book introduction, run through ADODB as the windows build it (the windows can't load here).
''' </summary>
Public Class MapLockTests
    <Fact>
    Public Sub UnlockChangesTheFirstLongOfEachRecordAndTwiceGivesTheFileBack()
        Dim file As String = Path.Combine(NewFolder(), "a.dat")
        Dim original(49151) As Byte
        Call New Random(8).NextBytes(original)
        IO.File.WriteAllBytes(file, original)

        EncryptFile.unlock(file)
        Dim once As Byte() = IO.File.ReadAllBytes(file)
        EncryptFile.unlock(file)

        For i As Integer = 0 To original.Length - 8 Step 8
            Dim covered As Boolean = i Mod 128 = 0 AndAlso i < 383 * 128
            Assert.Equal(covered, BitConverter.ToInt64(once, i) <> BitConverter.ToInt64(original, i))
        Next
        Assert.Equal(original, IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub BrarirenLockfileLocksTheFilesOfTheExtensionAndLeavesTheOthers()
        Dim dir As String = NewFolder()
        Dim db As String = Path.Combine(dir, "a.dat")
        MakeDb(db, "CREATE TABLE t (x INTEGER)")
        Dim locked As Byte() = File.ReadAllBytes(db)
        EncryptFile.unlock(db)
        Dim plain As Byte() = File.ReadAllBytes(db)
        File.WriteAllBytes(Path.Combine(dir, "m.jpm"), plain)
        File.WriteAllBytes(Path.Combine(dir, "b.idx"), plain)

        ' As the Lockfile window calls it: the folder with its separator.
        EncryptFile.BrarirenLockfile(dir & "\", 4, ".dat")
        EncryptFile.BrarirenLockfile(dir & "\", 4, ".jpm")

        Assert.Equal(locked, File.ReadAllBytes(db))
        Assert.Equal(locked, File.ReadAllBytes(Path.Combine(dir, "m.jpm")))
        Assert.Equal(plain, File.ReadAllBytes(Path.Combine(dir, "b.idx")))
    End Sub

    <Fact>
    Public Sub MapListQueryListsAMapEnteredInTheShippedIndex()
        Dim index As String = Shipped("map", "index.idx")
        ' Entered as the map update centre's adddownloadfiletoindex does, its ID as text.
        Dim cn As Connection = Open(index)
        Dim rs As New Recordset
        rs.Open(" SELECT * FROM  listfile", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        rs.AddNew()
        rs.Fields("NameFile").Value = "اورشلیم"
        rs.Fields("ID").Value = "12"
        rs.Update()
        Close(cn, index)

        Dim maps As String() = ListMaps(index)

        Assert.Equal({"12.jpm اورشلیم"}, maps)
    End Sub

    <Fact>
    Public Sub DeleteFileRecordRemovesTheEntryMarkedError()
        Dim index As String = Path.Combine(NewFolder(), "index.idx")
        MakeDb(index, "CREATE TABLE listfile (ID INTEGER, NameFile TEXT)",
               "INSERT INTO listfile VALUES (1, 'a')", "INSERT INTO listfile VALUES (2, 'b')")
        ' DeleteFileRecord's two passes: the entry whose map is gone is marked, then deleted.
        Dim cn As Connection = Open(index)
        Dim rs As New Recordset
        rs.Open(" SELECT * FROM  listfile", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        rs.MoveNext()
        rs.Fields("NameFile").Value = "Error"
        rs.Update()
        rs.Close()
        rs.Open(" Delete * FROM  listfile where ( NameFile ='Error' )", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Close(cn, index)

        Assert.Equal({"1.jpm a"}, ListMaps(index))
    End Sub

    <Fact>
    Public Sub GiveIntroQueryReadsTheBookFromTheShippedFile()
        Dim intro As String = Shipped("data", "Persian-BibleBookintroduction.dat")
        Dim cn As Connection = Open(intro)
        Dim rs As New Recordset
        rs.Open("INSERT INTO Bible VALUES (43, '<p>یوحنا</p>')", cn)
        Close(cn, intro)

        cn = Open(intro)
        Dim cmd As New Command
        cmd.ActiveConnection = cn
        cmd.CommandText = " SELECT *   FROM  Bible where ( Book = ? )"
        cmd.Parameters.Append(cmd.CreateParameter("Book", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, CInt("43")))
        rs.Open(cmd, Type.Missing, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Assert.Equal(1, rs.RecordCount)
        Assert.Equal("<p>یوحنا</p>", rs.Fields("Scripture").Value)
        Close(cn, intro)
    End Sub

    ''' <summary>
    ''' Map_Loaded's query: each entry as the file name it looks for and the name it lists.
    ''' </summary>
    Private Function ListMaps(index As String) As String()
        Dim cn As Connection = Open(index)
        Dim rs As New Recordset
        rs.Open(" SELECT * FROM  listfile", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Dim maps As New List(Of String)
        For i As Integer = 1 To rs.RecordCount
            maps.Add(Trim(Str(rs.Fields("ID").Value)) & ".jpm " & rs.Fields("NameFile").Value)
            rs.MoveNext()
        Next
        Close(cn, index)
        Return maps.ToArray()
    End Function

    ''' <summary>
    ''' A copy of a file that ships in the brariren folder beside the exe (and the tests).
    ''' </summary>
    Private Function Shipped(folder As String, name As String) As String
        Dim copy As String = Path.Combine(NewFolder(), name)
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(MapLockTests).Assembly.Location), "brariren", folder, name), copy)
        Return copy
    End Function

    Private Function Open(file As String) As Connection
        EncryptFile.unlock(file)
        Dim cn As New Connection
        cn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & file)
        Return cn
    End Function

    Private Sub Close(cn As Connection, file As String)
        cn.Close()
        EncryptFile.unlock(file)
    End Sub
End Class
