Imports System.IO
Imports Brariren.FTPLib
Imports Xunit

''' <summary>
''' The update centres' jobs, step by step as their windows run them (the windows don't load under
''' Mono): the catalogue fetched from a real FTP server on 127.0.0.1 and read by the windows'
''' queries, then the chosen file fetched and, for a map, entered into the installed index.
''' </summary>
Public Class UpdateCentreTests
    Implements IClassFixture(Of FtpServer), IDisposable
    Private ReadOnly srv As FtpServer
    Private ReadOnly local As String = NewFolder() & Path.DirectorySeparatorChar

    Public Sub New(ByVal srv As FtpServer)
        Me.srv = srv
        MakeDb(Path.Combine(srv.Root, "bible", "files", "bible.idx"),
               "CREATE TABLE ListFile (ID INTEGER, NameFile TEXT, comment TEXT)",
               "INSERT INTO ListFile VALUES (1, 'tpv', 'Today''s Persian'), (2, 'kjv', 'King James'), (3, 'nmv', 'New Millennium')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(local, True)
    End Sub

    ' loadDB, downloadbible, downloadmap: log in, change folder, fetch until DoDownload gives 0.
    Private Sub Fetch(ByVal remoteDir As String, ByVal name As String)
        Dim ftp As New FTP()
        ftp.Connect("127.0.0.1", FtpServer.User, FtpServer.Pass, srv.Port)
        ftp.ChangeDir(remoteDir)
        ftp.OpenDownload(local, name, True)
        While ftp.DoDownload() > 0
        End While
    End Sub

    ' Opens a locked file as the windows do, runs one statement, hands the open recordset to
    ' read, then closes and locks the file again.
    Private Sub Query(ByVal file As String, ByVal sql As String, ByVal read As Action(Of ADODB.Recordset))
        EncryptFile.unlock(local & file)
        Dim cn As New ADODB.Connection
        cn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & local & file)
        Dim rs As New ADODB.Recordset
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        read(rs)
        rs.Close()
        cn.Close()
        EncryptFile.unlock(local & file)
    End Sub

    ' BibleUpdateCenter.addfile (every comment) and checkfile (those with neither .bem nor .bemx).
    Private Function Comments(ByVal onlyNew As Boolean) As List(Of String)
        Dim list As New List(Of String)
        Query("bible.idx", " SELECT * FROM  ListFile order by Namefile ",
              Sub(rs)
                  For i = 1 To rs.RecordCount
                      Dim name As String = Trim(rs.Fields("Namefile").Value)
                      If Not onlyNew OrElse Not File.Exists(local & name & ".bem") And Not File.Exists(local & name & ".bemx") Then list.Add(CStr(rs.Fields("comment").Value))
                      rs.MoveNext()
                  Next
              End Sub)
        Return list
    End Function

    <Fact>
    Public Sub CheckForUpdatesListsTheCatalogueAllOrOnlyWhatIsNotInstalled()
        File.WriteAllText(local & "kjv.bem", "")
        File.WriteAllText(local & "nmv.bemx", "")
        Fetch("bible/files", "bible.idx")
        Assert.Equal({"King James", "New Millennium", "Today's Persian"}, Comments(False))
        Assert.Equal({"Today's Persian"}, Comments(True))
    End Sub

    <Fact>
    Public Sub DownloadingAChosenTranslationSavesItAndDropsItFromTheNewList()
        MakeBible(Path.Combine(srv.Root, "bible", "files", "tpv.bem"), "TPV", "r", {1, 1, 1, "In the beginning"})
        Fetch("bible/files", "bible.idx")
        ' DownloadSelectedItem_Click: the chosen comment gives the file's name.
        Dim strItem As String = "Today's Persian"
        Query("bible.idx", " SELECT * FROM  listfile where ( comment ='" & Replace(strItem, "'", "''") & "' )",
              Sub(rs) strItem = Trim(rs.Fields("NameFile").Value))
        Fetch("bible/files", strItem & ".bem")
        Assert.Equal(File.ReadAllBytes(Path.Combine(srv.Root, "bible", "files", "tpv.bem")), File.ReadAllBytes(local & "tpv.bem"))
        Assert.Equal({"King James", "New Millennium"}, Comments(True))
    End Sub

    <Fact>
    Public Sub DownloadingAMapEntersItIntoTheInstalledIndex()
        Dim remote As String = Path.Combine(srv.Root, "map", "files")
        MakeDb(Path.Combine(remote, "map.idx"), "CREATE TABLE ListFile (ID INTEGER, NameFile TEXT, comment TEXT)",
               "INSERT INTO ListFile VALUES (7, 'Jerusalem', ''), (8, 'Galilee', '')")
        File.WriteAllBytes(Path.Combine(remote, "7.jpm"), {1, 2, 3})
        MakeDb(local & "index.idx", "CREATE TABLE listfile (ID INTEGER, NameFile TEXT)")
        Fetch("map/files", "map.idx")
        ' DownloadSelectedItem_Click: the chosen name gives the map's ID, which names its file.
        Dim strItem As String = Nothing
        Query("map.idx", " SELECT * FROM  listfile where( NameFile ='Jerusalem' )", Sub(rs) strItem = Trim(Str(rs.Fields.Item("ID").Value)))
        Fetch("map/files", strItem & ".jpm")
        ' adddownloadfiletoindex: the map's row from map.idx is added to index.idx.
        Dim sFile As String = Nothing, sID As String = Nothing
        Query("map.idx", " SELECT * FROM  listfile where ( ID = " & strItem & " )",
              Sub(rs)
                  sFile = Trim(CStr(rs.Fields.Item("NameFile").Value))
                  sID = Trim(CStr(rs.Fields.Item("ID").Value))
              End Sub)
        Query("index.idx", " SELECT * FROM  listfile",
              Sub(rs)
                  rs.AddNew()
                  rs.Fields("NameFile").Value = sFile
                  rs.Fields("ID").Value = sID
                  rs.Update()
              End Sub)
        ' The map window lists an index row whose <ID>.jpm is on disk.
        Dim shown As New List(Of String)
        Query("index.idx", " SELECT * FROM  listfile",
              Sub(rs)
                  For i = 1 To rs.RecordCount
                      If File.Exists(local & Trim(Str(rs.Fields("ID").Value)) & ".jpm") Then shown.Add(rs.Fields("NameFile").Value)
                      rs.MoveNext()
                  Next
              End Sub)
        Assert.Equal({"Jerusalem"}, shown)
    End Sub
End Class
