' Reversibly scrambles data files by XOR-ing fixed positions in them, and walks folders to toggle,
' test or rename files by extension. XOR with the same mask undoes itself, so the one routine,
' unlock, both scrambles and unscrambles. Other modules therefore call it once before opening a
' database and once after closing it, which leaves the file as it was.
Imports System.IO
Module EncryptFile
    ''' <summary>
    ''' For j from 1 to 383, reads record j as a Long from a Random-mode file, XORs it with key*j +
    ''' 15425687230 and writes it back. For example, j = 1 gives the mask 16436697330 and j = 2
    ''' gives 17447707430. Running it twice restores the bytes. Errors are swallowed, and "" is
    ''' returned either way.
    ''' </summary>
    Public Function unlock(ByVal filePath As String)
        unlock = ""
        Try
            Dim j As Integer
            Dim Filenumber As Integer = FreeFile()
            Dim key As Long
            Dim record As Long
            FileOpen(Filenumber, filePath, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared)
            key = 1011010100
            For j = 1 To 383
                FileGet(Filenumber, record, j)
                record = record Xor (key * j + Long.Parse("15425687230"))
                FilePut(Filenumber, record, j)
            Next

            FileClose(Filenumber)
            unlock = ""
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Path must end with a separator, because it is joined straight to the file name. lenght
    ''' should equal the length of Inputextension, for example 4 for ".jpm". The new name is the
    ''' text before the first dot plus OutoutExtension, so "a.b.jpm" becomes "a" &amp;
    ''' OutoutExtension.
    ''' </summary>
    Public Sub FileRename(ByVal Path As String, ByVal lenght As Byte, ByVal Inputextension As String, ByVal OutoutExtension As String)


        Dim oDir As IO.DirectoryInfo = New IO.DirectoryInfo(Path)
        Dim oFiles() As IO.FileInfo = oDir.GetFiles

        For Each oFile As IO.FileInfo In oFiles
            If Microsoft.VisualBasic.Right(oFile.Name, lenght) = Inputextension Then
                Dim nameParts As String() = Microsoft.VisualBasic.Split(oFile.Name, ".")
                My.Computer.FileSystem.RenameFile(Path & oFile.Name, nameParts(0) & OutoutExtension)
            End If

        Next

    End Sub


    ''' <summary>
    ''' Toggles each file in Path that has the given extension. ".jpm" files go straight to unlock.
    ''' Other files are first opened as Jet databases, but both results of that test lead to unlock,
    ''' so each matching file is toggled once.
    ''' </summary>
    Public Sub BrarirenLockfile(ByVal Path As String, ByVal lenght As Byte, ByVal Inputextension As String)
        ' An error from any step is ignored, and execution goes on to the next statement.
        On Error Resume Next

        Dim ado_Con As New ADODB.Connection
        Dim Con_Path As String
        Dim dii As System.IO.DirectoryInfo
        Dim NamefileArray As System.IO.FileInfo()
        Dim FName As System.IO.FileInfo
        Dim ado_Rec As New ADODB.Recordset
        Dim strSQl As String = String.Empty
        Con_Path = String.Empty
        Dim Databasepass As String = String.Empty

        dii = New System.IO.DirectoryInfo(Path)
        NamefileArray = dii.GetFiles
        For Each FName In NamefileArray
            If Microsoft.VisualBasic.Right(FName.Name, lenght) = Inputextension Then


                If Inputextension = ".jpm" Then


                    unlock(Path & FName.Name)

                Else

                    Con_Path = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & Path & FName.Name
                    ado_Con.Open(Con_Path)
                    If Err.Number = -2147467259 Then
                        unlock(Path & FName.Name)
                    Else
                        unlock(Path & FName.Name)
                    End If


                    ado_Con.Close()

                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' For each folder index except the last, lists the files in directoryPath, counts its .mdb
    ''' files and records their names in biblefilename. It then toggles each one whose open under
    ''' folderFullPath does not produce the tested error code, and always returns True.
    ''' </summary>
    Private Function CheckBrarirenFile(ByVal directoryPath As String)
        Dim adocon As New ADODB.Connection
        Dim ConPath As String
        Dim adorecset As New ADODB.Recordset
        Dim strsql As String = String.Empty
        ConPath = String.Empty


        For indexer = LBound(CheckFolderandFile.folderpath) To UBound(CheckFolderandFile.folderpath) - 1

            Dim dii As New IO.DirectoryInfo(directoryPath)
            Dim NamefileArray As IO.FileInfo() = dii.GetFiles
            Dim folderFullPath As String = AppDomain.CurrentDomain.BaseDirectory + "brariren\" + CheckFolderandFile.folderpath(indexer)
            Dim filecount As Byte = 0
            filecount = NamefileArray.Count

            For Each FileName As IO.FileInfo In NamefileArray
                If Microsoft.VisualBasic.Right(FileName.ToString, 3) <> "mdb" Then

                    filecount = filecount - 1

                End If
            Next

            ReDim CheckFolderandFile.biblefilename(indexer)
            filecount = 0
            For Each FileName As IO.FileInfo In NamefileArray
                If Microsoft.VisualBasic.Right(FileName.ToString, 3) = "mdb" Then

                    CheckFolderandFile.biblefilename(indexer).FileName = FileName.ToString
                    ConPath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & folderFullPath & "\" & CheckFolderandFile.biblefilename(filecount).FileName
                    adocon.Open(ConPath)
                    If Err.Number = -2147467259 Then

                    Else
                        unlock(folderFullPath & "\" & CheckFolderandFile.biblefilename(filecount).FileName)

                    End If
                    filecount = filecount + 1
                End If


            Next
        Next

        Return True


    End Function

End Module
