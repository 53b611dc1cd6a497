' Builds a list of map names from the listfile table in the index.idx Jet database and shows the
' chosen map image in a flow document. On load, each row's ID names a .jpm file in brariren\map.
' Rows whose file exists are listed by NameFile, and any missing file brings up a message and a
' call to DeleteFileRecord, which removes those rows. Selecting a name queries its row again to
' rebuild the .jpm path, and GetThumbnail reads the bytes into a frozen bitmap. Each database
' access has EncryptFile.unlock called on index.idx before opening and again after closing.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports ADODB
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Partial Public Class Map
    ''' <summary>
    ''' The recordset is walked by RecordCount with MoveNext, so the keyset cursor is what lets
    ''' RecordCount report the real row count; a forward-only cursor would give -1 and the loop
    ''' would not run.
    ''' </summary>
    Private Sub Map_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim cnnNew As New Connection
        Dim rstNew As New Recordset
        Dim mapMissing As Boolean = False
        Try
            ListMap.Items.Clear()
            ListMap.FlowDirection = FlowDirection.RightToLeft
            Dim strsqlNew As String = String.Empty
            Dim strConNew As String = String.Empty
            ' unlock is called before the connection opens and again after it closes, in the Catch
            ' too, so the two calls bracket every use of index.idx.
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")
            strConNew = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx"
            cnnNew.Open(strConNew)
            strsqlNew = " SELECT * FROM  listfile"
            rstNew.Open(strsqlNew, cnnNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            For i As Integer = 1 To rstNew.RecordCount

                ' Str puts a leading space before a non-negative number, so Trim is needed: ID 12
                ' gives " 12", which becomes "brariren\map\12.jpm".
                Dim namef As String = AppDomain.CurrentDomain.BaseDirectory & "brariren\map\" & Trim(Str(rstNew.Fields("ID").Value)) & ".jpm"
                If My.Computer.FileSystem.FileExists(namef) = True Then
                    ListMap.Items.Add(rstNew.Fields("NameFile").Value)
                Else
                    mapMissing = True
                End If
                rstNew.MoveNext()
            Next
            rstNew.Close()
            cnnNew.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")
            ' mapMissing is True if at least one row lacked its file; the user is told to update
            ' the maps, and the rows with missing files are purged.
            If mapMissing = True Then
                MsgBox("در فایل‌های مربوط به نقشه مشکلی ایجاد شده است" & Chr(13) & " لطفا گزینه آپدیت نقشه‌ها را انتخاب کنید", MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxRight, "نرم‌افزار مژده")
                DeleteFileRecord()
            End If

        Catch ex As Exception
            ' On failure the connection is closed only if it was opened, and the second unlock
            ' call still runs so the bracket around index.idx is kept.
            If cnnNew.State <> ObjectStateEnum.adStateClosed Then cnnNew.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")
        End Try
    End Sub
    ''' <summary>
    ''' Works in two passes over listfile, using the same ID-to-path rule as Map_Loaded.
    ''' </summary>
    Public Sub DeleteFileRecord()
        Dim cnnNew As New Connection
        Dim rstNew As New Recordset
        Dim strsqlNew As String = String.Empty
        Dim strConNew As String = String.Empty
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")
        strConNew = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx"
        cnnNew.Open(strConNew)
        strsqlNew = " SELECT * FROM  listfile"
        rstNew.Open(strsqlNew, cnnNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Dim mapMissing As Boolean = False
        For i As Integer = 1 To rstNew.RecordCount

            Dim namef As String = AppDomain.CurrentDomain.BaseDirectory & "brariren\map\" & Trim(Str(rstNew.Fields("ID").Value)) & ".jpm"
            ' Each row whose .jpm file is absent is marked by setting NameFile to "Error" through
            ' the updatable keyset cursor.
            If My.Computer.FileSystem.FileExists(namef) = False Then
                rstNew.Fields("NameFile").Value = "Error"
                rstNew.Update()
            End If
            rstNew.MoveNext()
        Next
        rstNew.Close()
        ' Opening a recordset with this DELETE just runs it, removing every row marked in the
        ' first pass.
        strsqlNew = " Delete * FROM  listfile where ( NameFile ='Error' )"
        rstNew.Open(strsqlNew, cnnNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        cnnNew.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")
    End Sub
    ''' <summary>
    ''' Looks up the selected name in listfile, rebuilds its .jpm path from the ID of the
    ''' recordset's current row, and replaces the document's content with that image; strsqlNew is
    ''' reused to carry the path out of the loop.
    ''' </summary>
    Private Sub ListMap_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles ListMap.SelectionChanged
        Dim CTL As ListBox = CType(sender, ListBox)
        Dim cnnNew As New Connection
        Dim rstNew As New Recordset
        Dim strsqlNew As String = String.Empty
        Dim strConNew As String = String.Empty
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")
        strConNew = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx"
        cnnNew.Open(strConNew)

        ' Single quotes in the name are doubled so the SQL literal stays intact: North's becomes
        ' 'North''s'.
        strsqlNew = " SELECT * FROM  listfile where ( NameFile ='" & Replace(Convert.ToString(CTL.SelectedItem), "'", "''") & "' )"
        rstNew.Open(strsqlNew, cnnNew, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        rstNew.MoveFirst()
        For i As Integer = 1 To rstNew.RecordCount

            strsqlNew = AppDomain.CurrentDomain.BaseDirectory & "brariren\map\" & Trim(Str(rstNew.Fields("ID").Value)) & ".jpm"

        Next
        rstNew.Close()
        cnnNew.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")
        Dim MyFileName As String = strsqlNew
        ' Clearing the blocks first means the document only ever holds the newly selected map.
        document.Blocks.Clear()
        EncryptFile.unlock(MyFileName)
        Dim mapImage As New Image()

        mapImage.Source = GetThumbnail(MyFileName)
        document.Blocks.Add(New BlockUIContainer(mapImage))


        EncryptFile.unlock(MyFileName)

    End Sub
    ''' <summary>
    ''' The whole file is read into memory, so the bitmap holds no handle on the file; Freeze then
    ''' makes the image read-only and usable from other threads. Under On Error Resume Next a
    ''' failing step is skipped and execution goes on to the next.
    ''' </summary>
    Private Function GetThumbnail(fileName As String) As ImageSource
        On Error Resume Next
        Dim imageData As Byte() = File.ReadAllBytes(fileName)

        Dim ms As MemoryStream = New MemoryStream(imageData)

        Dim image As BitmapImage = New BitmapImage()
        image.BeginInit()
        image.StreamSource = ms
        image.EndInit()
        image.Freeze()
        Return image
    End Function
    ''' <summary>
    ''' Renames any .jpm file that System.Drawing cannot load to "file error" plus Str(Rnd), a
    ''' leading space and a random fraction in [0,1), so that several renamed files get different
    ''' names.
    ''' </summary>
    Private Sub CheckFileforImage()
        Dim pathT As String = AppDomain.CurrentDomain.BaseDirectory & "brariren\map"
        Dim dir As DirectoryInfo = New DirectoryInfo(pathT)
        Dim files As FileInfo() = dir.GetFiles()
        For Each fi As FileInfo In files
            ' Right compares case-sensitively under the default binary comparison, so a name
            ' ending in ".JPM" is skipped.
            If Microsoft.VisualBasic.Right(fi.Name, 4) = ".jpm" Then
                Dim FileName As String = pathT & "\" & fi.Name
                EncryptFile.unlock(FileName)
                If (Not (IsValidImage(FileName))) Then
                    My.Computer.FileSystem.RenameFile(FileName, "file error" & Str(Rnd))
                Else

                    EncryptFile.unlock(FileName)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Image.FromFile throws OutOfMemoryException when the file is not a recognized image format,
    ''' and that is read as invalid; other exceptions, such as for a missing file, are not caught
    ''' and reach the caller.
    ''' </summary>
    Public Function IsValidImage(ByVal filename As String) As Boolean
        Try
            Dim img As System.Drawing.Image = System.Drawing.Image.FromFile(filename)
        Catch oe As System.OutOfMemoryException

            Return False
        End Try
        Return True
    End Function

End Class
