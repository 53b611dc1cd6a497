' Builds the program's view of its data folders under a brariren directory beside the executable
' and fills module-level arrays that other code reads. fillfolderpath is the entry point: it names
' the folders, creates any that are missing, then scans the bible, commentary and map folders. For
' each bible or commentary database it opens the file through ADODB and copies its info table into
' one structure per file. CrossReferenceFunction turns reference text such as "Gen.1.1" into
' crossreference rows and reads single verses from biblefilename(0), so it needs fillfolderpath to
' have run first. SaveandLoad keeps the last book, chapter and verse in bibleinfo.xml and reads
' the book-name language from the registry.
Imports System.IO
Imports ADODB
Imports System.Xml

''' <summary>
''' Every array here is replaced as a whole, through ReDim, by its fill method, so readers see only
''' the result of the latest scan.
''' </summary>
Public Module CheckFolderandFile
    'Structure and fill of bible data file
    Public Structure BibleFileDetail
        ''' <summary>
        ''' FileName is the bare name without folder; TabName comes from the info table's Name
        ''' column, TabToolTip from bibleinfo and lan from language.
        ''' </summary>
        Dim FileName, TabName, TabToolTip, lan As String
        ''' <summary>
        ''' The file's full path, its details from the info table, and the colour (a brush name) its
        ''' text takes in the compare view.
        ''' </summary>
        Dim AddressBible, BibleInfo, color As String
        ''' <summary>
        ''' Copied from the info table's type column.
        ''' </summary>
        Dim type As Byte
    End Structure
    Public Structure CommentaryFileDetail
        Dim FileName, TabName, TabToolTip, lan As String
        ''' <summary>
        ''' Both come from the info table; haveaVerse is read from its verse column.
        ''' </summary>
        Dim type, haveaVerse As Byte
    End Structure
    ''' <summary>
    ''' Folder names relative to brariren; the array has a ninth slot, index 8, which is never
    ''' named.
    ''' </summary>
    Public folderpath() As String
    ''' <summary>
    ''' Filled by fillSoftwarefile from .bem files; the upper bound equals the number of matches, so
    ''' the last element keeps its default, empty fields.
    ''' </summary>
    Public biblefilename() As BibleFileDetail
    ''' <summary>
    ''' Filled from .bemx files by fillSoftwarefileVisibility, with the same trailing empty element.
    ''' </summary>
    Public biblefilenameVisibility() As BibleFileDetail
    Public Commentaryfilename() As CommentaryFileDetail
    Public Sub fillfolderpath()
        ' ReDim with 8 gives indices 0 to 8, but only 0 to 7 are given names below.
        ReDim folderpath(8)
        folderpath(0) = "bible"
        folderpath(1) = "data"
        folderpath(2) = "dictionary"
        folderpath(3) = "map"
        folderpath(4) = "sound"
        folderpath(5) = "movie"
        folderpath(6) = "crossreference"
        folderpath(7) = "Commentary"
        ' The folders must exist before the scans below, because DirectoryInfo.GetFiles throws on
        ' a missing folder.
        CheckSoftwareFolder()
        ' With length 4, a file named "x.bemx" ends in "bemx", so it is not taken as a .bem file
        ' here.
        fillSoftwarefile(AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(0), ".bem", 4)
        ' The length argument must equal the extension's length: Right of "x.bemx" with 5 gives
        ' ".bemx", which matches.
        fillSoftwarefileVisibility(AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(0), ".bemx", 5)
        fillSoftwareCommentary(AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(7), ".cem", 4)
        fillMapFile(AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(3), ".jpm", 4)

    End Sub
    Public Sub CheckSoftwareFolder()
        ' Stops at UBound - 1, so the unnamed slot 8 never becomes a folder path.
        For i As Integer = LBound(folderpath) To UBound(folderpath) - 1
            If Not My.Computer.FileSystem.DirectoryExists(AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(i)) Then My.Computer.FileSystem.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(i))
        Next

    End Sub
    ''' <summary>
    ''' First counts the files whose last lenght characters equal extension, sizes biblefilename
    ''' from that count, then opens each matching database in turn and copies its info row into the
    ''' next element.
    ''' </summary>
    Public Sub fillSoftwarefile(ByVal str As String, ByVal extension As String, ByVal lenght As Byte)
        Dim directoryInfo = New IO.DirectoryInfo(str)
        Dim fileInfo() = directoryInfo.GetFiles
        Dim con As Connection = New ConnectionClass
        Dim file As IO.FileInfo
        Dim rs As New ADODB.Recordset
        Dim count As Byte = 0
        Dim quary As String = String.Empty
        Dim constring As String = String.Empty

        ' count is a Byte, so the folder may hold at most 255 files of any kind before this
        ' assignment overflows.
        count = fileInfo.Count
        For Each file In fileInfo
            If Not Strings.Right(file.Name, lenght) = extension Then
                count -= 1
            End If
        Next
        ' The upper bound is the match count, giving one spare element; with no matches the array
        ' holds a single empty element.
        ReDim biblefilename(count)
        count = 0
        For Each file In fileInfo
            If Strings.Right(file.Name, lenght) = extension Then
                biblefilename(count).FileName = file.Name
                biblefilename(count).AddressBible = str + "\" + biblefilename(count).FileName
                ' The same full path goes to unlock before the open and after the close, so any
                ' change to the path must be made in both places.
                unlock(str + "\" + biblefilename(count).FileName)
                ' A name ending in .bem opens through Jet 4.0 with no password; any other
                ' extension passed in opens through ACE 12.0 with the dbpass password and
                ' encryption.
                If Strings.Right(file.Name, lenght) = ".bem" Then
                    constring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" + str + "\" + biblefilename(count).FileName
                Else
                    constring = "PROVIDER=Microsoft.ACE.OLEDB.12.0;DATA SOURCE=" + str + "\" + biblefilename(count).FileName + ";Jet OLEDB:Database Password=" & Trim(dbpass) & ";Jet OLEDB:Encrypt Database=true;"
                End If
                ' One connection and one recordset serve every file, so both are closed at the end
                ' of each pass before being reopened for the next file.
                con.Open(constring)
                quary = "SELECT * FROM info"
                rs.Open(quary, con, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                ' The keyset cursor gives a real RecordCount; each row overwrites the same
                ' element, so with several info rows the last one wins.
                For j = 1 To rs.RecordCount
                    biblefilename(count).TabName = rs.Fields("Name").Value
                    biblefilename(count).TabToolTip = rs.Fields("bibleinfo").Value
                    biblefilename(count).BibleInfo = rs.Fields("bibleinfo").Value
                    biblefilename(count).lan = rs.Fields("language").Value
                    biblefilename(count).type = rs.Fields("type").Value
                    rs.MoveNext()
                Next
                rs.Close()
                con.Close()
                unlock(str + "\" + biblefilename(count).FileName)
                count += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors fillSoftwarefile for the Commentary folder and also reads the verse column, but
    ''' keeps no full path for each file.
    ''' </summary>
    Public Sub fillSoftwareCommentary(ByVal str As String, ByVal extension As String, ByVal lenght As Byte)
        Dim directoryInfo = New IO.DirectoryInfo(str)
        Dim fileInfo() = directoryInfo.GetFiles
        Dim con As Connection = New ConnectionClass
        Dim file As IO.FileInfo
        Dim rs As New ADODB.Recordset
        Dim count As Byte = 0
        Dim quary As String = String.Empty
        Dim constring As String = String.Empty

        count = fileInfo.Count
        For Each file In fileInfo
            If Not Strings.Right(file.Name, lenght) = extension Then
                count -= 1
            End If
        Next
        ReDim Commentaryfilename(count)
        count = 0
        For Each file In fileInfo
            If Strings.Right(file.Name, lenght) = extension Then
                Commentaryfilename(count).FileName = file.Name
                unlock(str + "\" + Commentaryfilename(count).FileName)
                If Strings.Right(file.Name, lenght) = ".cem" Then
                    constring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" + str + "\" + Commentaryfilename(count).FileName
                Else
                    constring = "PROVIDER=Microsoft.ACE.OLEDB.12.0;DATA SOURCE=" + str + "\" + Commentaryfilename(count).FileName + ";Jet OLEDB:Database Password=" & Trim(dbpass) & ";Jet OLEDB:Encrypt Database=true;"
                End If
                con.Open(constring)
                quary = "SELECT * FROM info"
                rs.Open(quary, con, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                For j = 1 To rs.RecordCount
                    Commentaryfilename(count).TabName = rs.Fields("Name").Value
                    Commentaryfilename(count).TabToolTip = rs.Fields("bibleinfo").Value
                    Commentaryfilename(count).lan = rs.Fields("language").Value
                    Commentaryfilename(count).type = rs.Fields("type").Value
                    Commentaryfilename(count).haveaVerse = rs.Fields("verse").Value
                    rs.MoveNext()
                Next
                rs.Close()
                con.Close()
                unlock(str + "\" + Commentaryfilename(count).FileName)
                count += 1
            End If
        Next
    End Sub
    Public MapFiles() As MapFile
    Public Structure MapFile
        Dim FileName As String
    End Structure
    ''' <summary>
    ''' Collects only the file names of matching maps; no database is opened, so unlock and the
    ''' connection are not involved.
    ''' </summary>
    Public Sub fillMapFile(ByVal str As String, ByVal extension As String, ByVal lenght As Byte)
        Dim directoryInfo = New IO.DirectoryInfo(str)
        Dim fileInfo() = directoryInfo.GetFiles
        Dim file As IO.FileInfo
        Dim count As Byte = 0

        count = fileInfo.Count
        For Each file In fileInfo
            If Not Strings.Right(file.Name, lenght) = extension Then
                count -= 1
            End If
        Next
        ReDim MapFiles(count)
        count = 0
        For Each file In fileInfo
            If Strings.Right(file.Name, lenght) = extension Then
                MapFiles(count).FileName = file.Name
                count += 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same scan as fillSoftwarefile over the .bemx files, but it fills neither AddressBible nor
    ''' BibleInfo.
    ''' </summary>
    Public Sub fillSoftwarefileVisibility(ByVal str As String, ByVal extension As String, ByVal lenght As Byte)
        Dim directoryInfo = New IO.DirectoryInfo(str)
        Dim fileInfo() = directoryInfo.GetFiles
        Dim con As Connection = New ConnectionClass
        Dim file As IO.FileInfo
        Dim rs As New ADODB.Recordset
        Dim count As Byte = 0
        Dim quary As String = String.Empty
        Dim constring As String = String.Empty

        count = fileInfo.Count
        For Each file In fileInfo
            If Not Strings.Right(file.Name, lenght) = extension Then
                count -= 1
            End If
        Next
        ReDim biblefilenameVisibility(count)
        count = 0
        For Each file In fileInfo
            If Strings.Right(file.Name, lenght) = extension Then
                biblefilenameVisibility(count).FileName = file.Name
                unlock(str + "\" + biblefilenameVisibility(count).FileName)
                If Strings.Right(file.Name, lenght) = extension Then
                    constring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" + str + "\" + biblefilenameVisibility(count).FileName
                Else
                    constring = "PROVIDER=Microsoft.ACE.OLEDB.12.0;DATA SOURCE=" + str + "\" + biblefilenameVisibility(count).FileName + ";Jet OLEDB:Database Password=" & Trim(dbpass) & ";Jet OLEDB:Encrypt Database=true;"
                End If
                con.Open(constring)
                quary = "SELECT * FROM info"
                rs.Open(quary, con, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                For j = 1 To rs.RecordCount
                    biblefilenameVisibility(count).TabName = rs.Fields("Name").Value
                    biblefilenameVisibility(count).TabToolTip = rs.Fields("bibleinfo").Value
                    biblefilenameVisibility(count).lan = rs.Fields("language").Value
                    biblefilenameVisibility(count).type = rs.Fields("type").Value
                    rs.MoveNext()
                Next
                rs.Close()
                con.Close()
                unlock(str + "\" + biblefilenameVisibility(count).FileName)
                count += 1
            End If
        Next
    End Sub
    Public CrossReference() As String
    Public datafilename(), dicfilename(), mapfilename(), soundfilename(), moviefilename() As String
End Module
    Module CrossReferenceFunction
        ''' <summary>
        ''' Adds rows to the crossreference table of the database named by CONN, linking the source
        ''' verse to one target verse or to each verse of a target range.
        ''' </summary>
        Public Function crfConvert(src As String, trg As String, CONN As String) As String
            Dim res As String = String.Empty
            Dim conCRF As Connection = New ConnectionClass
            Dim s2() As String
            Dim s3() As String
            Dim s1() As String
            Dim BookEndVerse() As String
            Dim j As Byte
            Dim rs As New ADODB.Recordset
            Dim quary As String = String.Empty
            Dim src_con, trg_con As String

            src_con = String.Empty
            trg_con = String.Empty

            'open db
            conCRF.Open(CONN)

            'load base table data 
            quary = " SELECT * FROM crossreference"
            rs.Open(quary, conCRF, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)


            src_con = src
            trg_con = trg
            ' Each reference is book.chapter.verse; the book's short name becomes its index j, 1
            ' to 66, where NameBook_EN_Short(j) equals it, and a name not found stays as text.
            s1 = src_con.Split(".")
            For j = 1 To 66
                If NameBook_EN_Short(j) = s1(0) Then
                    s1(0) = j
                    Exit For
                End If
            Next

            ' A hyphen marks a range; each side is a full reference, as in "Gen.1.30-Gen.2.2".
            If trg_con.Contains("-") Then
                BookEndVerse = trg_con.Split("-")
                'trgBook , trgChapter , trgVerseS = trg
                s2 = BookEndVerse(0).Split(".")
                For j = 1 To 66
                    If NameBook_EN_Short(j) = s2(0) Then
                        s2(0) = j
                        Exit For
                    End If
                Next
                'trgBook , trgChapter , trgVerseE = trg
                s3 = BookEndVerse(1).Split(".")
                For j = 1 To 66
                    If NameBook_EN_Short(j) = s3(0) Then
                        s3(0) = j
                        Exit For
                    End If
                Next
                ' Within one chapter the verse numbers of the two ends form the range. For
                ' example, "Gen.1.1-Gen.1.5" adds five rows with verses 1 to 5.
                If s2(0) = s3(0) And s2(1) = s3(1) Then
                    ' j is a Byte, so both verse numbers of a one-chapter range must lie within 0
                    ' to 255.
                    For j = s2(2) To s3(2)
                        rs.AddNew()
                        rs.Fields("srcBook").Value = s1(0)
                        rs.Fields("srcChapter").Value = s1(1)
                        rs.Fields("srcVerse").Value = s1(2)
                        ' Book and chapter are taken from the range's end, which equals its start
                        ' in this branch.
                        rs.Fields("crfBook").Value = s3(0)
                        rs.Fields("crfChapter").Value = s3(1)
                        rs.Fields("crfVerse").Value = j
                        rs.Update()
                    Next
                Else
                    ' A range over chapters takes its verses, in order, from the file's Bible
                    ' table: "Gen.1.30-Gen.2.2" gives 1:30, 1:31, 2:1 and 2:2.
                    Dim cmd As New ADODB.Command
                    Dim verses As New ADODB.Recordset
                    cmd.ActiveConnection = conCRF
                    ' Each verse gets one key, book * 1000000 + chapter * 1000 + verse. Book 1,
                    ' chapter 1, verse 30 gives 1001030, and chapter 2, verse 2 gives 1002002. The
                    ' keys keep verse order only while chapters and verses stay below 1000.
                    cmd.CommandText = " SELECT book, chapter, verse FROM Bible where ( book * 1000000 + chapter * 1000 + verse between ? And ? ) order by book, chapter, verse "
                    For Each value As Integer In {s2(0) * 1000000 + s2(1) * 1000 + s2(2), s3(0) * 1000000 + s3(1) * 1000 + s3(2)}
                        ' Appended in order, lower key first, to match the two ? placeholders of
                        ' BETWEEN.
                        cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 4, value))
                    Next
                    verses.Open(cmd, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                    For v = 1 To verses.RecordCount
                        rs.AddNew()
                        rs.Fields("srcBook").Value = s1(0)
                        rs.Fields("srcChapter").Value = s1(1)
                        rs.Fields("srcVerse").Value = s1(2)
                        rs.Fields("crfBook").Value = verses.Fields("book").Value
                        rs.Fields("crfChapter").Value = verses.Fields("chapter").Value
                        rs.Fields("crfVerse").Value = verses.Fields("verse").Value
                        rs.Update()
                        verses.MoveNext()
                    Next
                    verses.Close()
                End If
            Else

                ' Without a hyphen the target is one verse, added as a single row.
                s2 = trg_con.Split(".")
                For j = 1 To 66
                    If NameBook_EN_Short(j) = s2(0) Then
                        s2(0) = j
                        Exit For
                    End If
                Next

                rs.AddNew()
                rs.Fields("srcBook").Value = s1(0)
                rs.Fields("srcChapter").Value = s1(1)
                rs.Fields("srcVerse").Value = s1(2)
                rs.Fields("crfBook").Value = s2(0)
                rs.Fields("crfChapter").Value = s2(1)
                rs.Fields("crfVerse").Value = s2(2)
                rs.Update()
            End If


            'close database
            rs.Close()
            conCRF.Close()

            ' res is never assigned, so the result is always an empty string; the effect of the
            ' call is the rows added.
            Return res
        End Function
        ''' <summary>
        ''' Reads one verse from the first bible file, biblefilename(0), always through Jet 4.0 with
        ''' no password, so that element must be a filled .bem entry.
        ''' </summary>
        Public Function bindCRF(book As Byte, chapter As Byte, verse As Byte) As String
            Dim verseText As String
            verseText = ""

            Dim con As Connection = New ConnectionClass
            Dim rs As New ADODB.Recordset
            Dim quary As String = String.Empty
            Dim constring As String = String.Empty

            unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(0) + "\" + biblefilename(0).FileName)
            constring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" + AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(0) + "\" + biblefilename(0).FileName

            con.Open(constring)
            ' The values are Bytes, so only digits go into the query text.
            quary = " SELECT * FROM  Bible where ( Book =" & book & ") And ( Chapter =" & chapter & " ) And ( verse =" & verse & " ) order by book , chapter , verse "
            rs.Open(quary, con, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            ' Each row replaces verseText, so the last matching row is returned with a trailing
            ' newline; with no match the result is an empty string.
            For i = 1 To rs.RecordCount
                verseText = rs.Fields("Scripture").Value + vbNewLine
            Next
            rs.Close()
            con.Close()
            unlock(AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(0) + "\" + biblefilename(0).FileName)
            Return verseText

        End Function
    End Module
Module SaveandLoad
    'save last location 
    Public Sub SaveversonExit()
        ' Writes the current book, chapter and verse as Table/BibleHolder/book, Chapter and Verse;
        ' any exception is swallowed, so a failed save leaves no message.
        Try
            Dim writer As XmlTextWriter
            ' A relative name, so the file goes to the current working directory rather than the
            ' executable's folder.
            writer = New XmlTextWriter("bibleinfo.xml", System.Text.Encoding.UTF8)
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.Indentation = 2
            writer.WriteStartElement("Table")
            createNode(BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, BibleChapterandVerseInfo.Versenumber, writer)
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Close()
        Catch e As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes one BibleHolder element with its three children in the order that xmlReader reads
    ''' them back.
    ''' </summary>
    Private Sub createNode(ByVal pBook As String, ByVal pChapter As String, ByVal pVerse As String, ByVal writer As XmlTextWriter)
        Try
            writer.WriteStartElement("BibleHolder")
            writer.WriteStartElement("book")
            writer.WriteString(pBook)
            writer.WriteEndElement()
            writer.WriteStartElement("Chapter")
            writer.WriteString(pChapter)
            writer.WriteEndElement()
            writer.WriteStartElement("Verse")
            writer.WriteString(pVerse)
            writer.WriteEndElement()
            writer.WriteEndElement()
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the position saved by SaveversonExit, or falls back to book 43, chapter 3, verse 16
    ''' when reading fails.
    ''' </summary>
    Public Sub xmlReader()
        Try

            Dim ds As New DataSet
            ' Closed on every path, or the file stays open and SaveversonExit cannot rewrite it.
            Using reader As New XmlTextReader("bibleinfo.xml")
                ' With no resolver, no external DTD or entity is fetched while the file is read.
                reader.XmlResolver = Nothing
                ds.ReadXml(reader)
            End Using
            ' ReadXml infers one table from BibleHolder with columns in element order, so items 0,
            ' 1 and 2 are book, Chapter and Verse.
            BibleChapterandVerseInfo.Booknumber = ds.Tables(0).Rows(0).Item(0)
            BibleChapterandVerseInfo.Bookchapter = ds.Tables(0).Rows(0).Item(1)
            BibleChapterandVerseInfo.Versenumber = ds.Tables(0).Rows(0).Item(2)
        Catch ex As Exception
            ' Reached on any failure: a missing file, bad XML, or a table or row that does not
            ' exist.
            BibleChapterandVerseInfo.Booknumber = "43"
            BibleChapterandVerseInfo.Bookchapter = "3"
            BibleChapterandVerseInfo.Versenumber = "16"
        End Try
    End Sub

    ''' <summary>
    ''' The language of the book names (1 English, 2 Persian, 3 Arabic), kept in the Windows
    ''' registry; Persian, the language of the program, while none is set.
    ''' </summary>
    Public Function windowsRegistersReader() As String
        ' GetValue returns the default "2" when the key exists but has no Language value, and
        ' Nothing when the key is absent, which If also turns into "2".
        Return If(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Brariren", "Language", "2"), "2")
    End Function


End Module
