Imports System.IO
Imports Xunit

' The tests of the program's modules share its module-level state (folderpath, biblefilename,
' the current place) and its data files, so they must not run at the same time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Makes the small data files that the tests read: an SQLite file through the ADODB stand-in,
''' long enough for the XOR lock and left locked, as the program keeps its files.
''' </summary>
Module TestData
    Public Sub MakeDb(ByVal path As String, ByVal ParamArray statements() As String)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        File.WriteAllBytes(path, New Byte() {})
        Dim cn As New ADODB.Connection
        cn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path)
        For Each statement In statements
            Dim rs As New ADODB.Recordset
            rs.Open(statement, cn)
        Next
        cn.Close()
        Using f As New FileStream(path, FileMode.Open)
            f.SetLength(Math.Max(f.Length, 49152))
        End Using
        EncryptFile.unlock(path)
    End Sub

    ''' <summary>
    ''' A translation file with its info row and the given Bible rows (Book, Chapter, Verse,
    ''' Scripture).
    ''' </summary>
    Public Sub MakeBible(ByVal path As String, ByVal name As String, ByVal lan As String, ByVal ParamArray verses()() As Object)
        Dim rows As New List(Of String) From {
            "CREATE TABLE info (Name TEXT, bibleinfo TEXT, language TEXT, type INTEGER)",
            "CREATE TABLE Bible (Book INTEGER, Chapter INTEGER, Verse INTEGER, Verse2 TEXT, Subject TEXT, Scripture TEXT, srch TEXT)",
            String.Format("INSERT INTO info VALUES ('{0}', 'about {0}', '{1}', 1)", name, lan)}
        For Each v In verses
            rows.Add(String.Format("INSERT INTO Bible VALUES ({0}, {1}, {2}, '', '', '{3}', '{3}')", v))
        Next
        MakeDb(path, rows.ToArray())
    End Sub

    ''' <summary>
    ''' A new empty folder for one test.
    ''' </summary>
    Public Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "brariren" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function
End Module
