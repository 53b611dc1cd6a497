Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Brariren.FTPLib
Public Class MapUpdateCenter
    Inherits System.Windows.Window
    Public remotePathMap As String
    Public mes As String
    Public remotePort As Integer
    Public bytes As Integer

    Public clientSocket As Socket

    Public retValue As Integer

    Public debug As Boolean
    Public logined As Boolean
    Public reply As String

    ''' <summary>
    ''' BLOCK_SIZE must come before buffer: field initializers run in declaration order, so buffer
    ''' is sized from 512. A VB array is declared by its upper bound, so BLOCK_SIZE - 1 gives
    ''' exactly 512 slots, indexed 0 to 511.
    ''' </summary>
    Public BLOCK_SIZE As Integer = 512
    Public buffer(BLOCK_SIZE - 1) As [Byte]
    Public ASCII As Encoding = Encoding.ASCII

    Public targetFileName As String


    Public SourceFileName As String

    Public folderpath As String
    Public UplStr As String
    Dim flags As Boolean = True
    Dim count As Integer
    Dim filesize As Long
    Dim lenfile As Long
    Dim checkend As Boolean = False

    ''' <summary>
    ''' Local folder for map.idx, the numbered .jpm map files and index.idx. Other methods build the
    ''' same folder from the base directory with a lowercase "brariren", which Windows treats as the
    ''' same path.
    ''' </summary>
    Private path As String = AppDomain.CurrentDomain.BaseDirectory & "Brariren\map\"

    ''' <summary>
    ''' Written by both the index download and every map download thread, so it holds whichever
    ''' percentage was computed last. It feeds only the console line.
    ''' </summary>
    Dim perc As Integer = 0

    Dim itm As ListViewItem
    ''' <summary>
    ''' The download handler first fills this with the selected display name and then replaces it
    ''' with that name's ID.
    ''' </summary>
    Dim strItem As String

    ''' <summary>
    ''' fillremote runs before anything else. The list then shows only maps whose .jpm file is
    ''' missing, and only if an earlier update already left a map.idx on disk.
    ''' </summary>
    Private Sub Window_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        fillremote()
        ListItem.Items.Clear()
        ListItem.FlowDirection = Windows.FlowDirection.RightToLeft
        ' On a first run there is no map.idx, so the list stays empty until the user asks for an
        ' update.
        If My.Computer.FileSystem.FileExists(path & "map.idx") = True Then
            Call addfile()
        End If
    End Sub

    ''' <summary>
    ''' These delegates carry UI work from the background download threads to the window's thread
    ''' through Dispatcher.Invoke. Invoke is synchronous, so each worker waits until the control has
    ''' been updated.
    ''' </summary>
    Protected Delegate Sub UPDATEMESSAGE(progress As Integer)
    Protected Delegate Sub DownloadFilesDelegate(progress As Integer)
    Protected Delegate Sub EnableDownload()
    Protected Delegate Sub DisableDownload()
    Protected Delegate Sub ClearListView()
    Protected Delegate Sub addfiletolistitem(value As String)
    Protected Delegate Sub ClearMap()
    ''' <summary>
    ''' Runs on the background thread started by the update button. It downloads a fresh map.idx,
    ''' re-enables the buttons and then rebuilds the list of missing maps from that file.
    ''' </summary>
    Private Sub loadDB()
        Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
        remotePathMap = "map/files"
        remotePort = 21

        debug = False
        logined = False

        targetFileName = Nothing
        Dim target As FTP = New FTP()
        Try
            target.Connect(remoteHost, remoteUser, remotePass)
            target.ChangeDir(remotePathMap)
            perc = 0
            target.OpenDownload("brariren\map\", "map.idx", True)
            ' The loop runs while DoDownload returns a positive value. Each pass turns bytes
            ' received into a percentage, for example 512 of 2048 bytes gives 512*100/2048 = 25.
            While target.DoDownload() > 0
                perc = CInt((target.BytesTotal * 100) / target.FileSize)
                Me.Dispatcher.Invoke(New Updatedelegate(AddressOf FILLDownloadbar), CInt(target.BytesTotal * 100 / target.FileSize))
                Console.Write("Downloading: {0}/{1} {2}%", target.BytesTotal, target.FileSize, perc & vbCr)
                Console.Out.Flush()
            End While

            Console.WriteLine("")


            ' EnableDownloadButton already runs addfile on the UI thread. checkfile then clears
            ' the list and fills it again from this thread.
            Me.Dispatcher.Invoke(New EnableDownload(AddressOf EnableDownloadButton))
            Call checkfile()

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    Protected Delegate Sub Updatedelegate(ByVal progress As Integer)
    Public Sub FILLDownloadbar(ByVal PERCENT As Integer)
        DownloadBar.Value = PERCENT

    End Sub

    ''' <summary>
    ''' Lists, through the dispatcher, the display name of every map.idx row whose ID has no local
    ''' .jpm file. If none are missing, it tells the user so and disables the download button.
    ''' </summary>
    Sub checkfile(Optional ByVal again As Boolean = True)
        Try
            Me.Dispatcher.Invoke(New ClearMap(AddressOf ClearMapList))
            Dim i As Integer
            Dim countaddFile As Integer

            Dim DB As New ADODB.Connection
            Dim rs As New ADODB.Recordset

            Dim STRSQL As String = String.Empty
            Dim StrOLEDB As String = String.Empty

            Call unlock(path & "map.idx")

            StrOLEDB = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "map.idx"
            DB.Open(StrOLEDB)

            STRSQL = " SELECT * FROM  ListFile"
            ' A keyset cursor is used because ADO reports a real RecordCount for it, and the For
            ' loop depends on that count. A forward-only cursor would report -1 and the loop would
            ' not run.
            rs.Open(STRSQL, DB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            countaddFile = 0

            For i = 1 To rs.RecordCount
                ' Str puts a leading space before a positive number, so Trim is needed. For
                ' example, ID 17 becomes " 17", then "17", and the check looks for 17.jpm in the
                ' map folder.
                If My.Computer.FileSystem.FileExists(path & Trim(Str(rs.Fields.Item("ID").Value)) & ".jpm") <> True Then
                    countaddFile = countaddFile + 1
                    Dim message As String = CStr(rs.Fields.Item("NameFile").Value)
                    Me.Dispatcher.Invoke(New addfiletolistitem(AddressOf addFiletoList), message)
                End If
                rs.MoveNext()
            Next
            rs.Close()
            DB.Close()


            Call unlock(path & "map.idx")

            ' Reached only when every listed map already exists locally.
            If countaddFile = 0 Then
                MsgBox("نقشه‌ها بطور کامل نصب شده‌اند و فایل جدیدی برای دانلود وجود ندارد", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
                Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
            End If

        Catch ex As Exception
            ' Any failure is retried once with again set to False, so a second failure ends
            ' silently and the list stays as far as it got.
            If again Then Call checkfile(False)
        End Try

    End Sub
    Sub DisableDownloadButton()
        DownloadSelectedItem.IsEnabled = False
    End Sub
    Sub ClearMapList()
        ListItem.Items.Clear()
    End Sub
    ''' <summary>
    ''' addfile rebuilds the list from the current map.idx. If nothing is missing it closes the
    ''' window, so code that runs after this call may find the window closed.
    ''' </summary>
    Sub EnableDownloadButton()
        DownloadSelectedItem.IsEnabled = True
        CheckNewUpdate.IsEnabled = True

        Me.Hide()
        Me.Show()

        Call addfile()
    End Sub
    Sub addFiletoList(ByVal value As String)
        ListItem.Items.Add(value)
        ' Each name added turns the download button back on, so a list that is not empty stays
        ' downloadable.
        DownloadSelectedItem.IsEnabled = True
    End Sub
    ''' <summary>
    ''' For each selected display name, this looks up its ID in map.idx and fetches that ID's .jpm
    ''' on a background thread of its own.
    ''' </summary>
    Private Sub DownloadSelectedItem_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles DownloadSelectedItem.Click
        Try
            If IsConnectionAvailable() = True Then


                For Each item As Object In ListItem.SelectedItems
                    remotePathMap = "map/files"
                    strItem = TryCast(item, String)

                    Dim DB As New ADODB.Connection
                    Dim rs As New ADODB.Recordset

                    Dim STRSQL As String = String.Empty
                    Dim StrOLEDB As String = String.Empty
                    Call unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\map.idx")
                    StrOLEDB = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\map\map.idx"
                    DB.Open(StrOLEDB)

                    ' Single quotes are doubled so the name fits inside the SQL string literal,
                    ' for example O'Neil becomes O''Neil.
                    STRSQL = " SELECT * FROM  listfile where( NameFile ='" & Replace(strItem, "'", "''") & "' )"
                    rs.Open(STRSQL, DB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    ' If no row matches, MoveFirst raises an error. That error goes to the Catch
                    ' below, which shows the connection message and closes the window.
                    rs.MoveFirst()
                    Dim i As Integer
                    ' If several rows share the name, each pass overwrites strItem, so the last
                    ' row's ID is used.
                    For i = 1 To rs.RecordCount
                        strItem = Trim(Str(rs.Fields.Item("ID").Value))
                    Next
                    rs.Close()
                    DB.Close()
                    Call unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\map.idx")

                    DownloadBar.Value = 0
                    remotePort = 21

                    debug = False
                    logined = False

                    targetFileName = Nothing

                    ' One thread starts per selected item, so several downloads can run at the
                    ' same time and share DownloadBar and perc. Start passes the ID string that
                    ' strItem holds at this moment.
                    Dim thread1 As New Thread(AddressOf downloadmap)
                    thread1.SetApartmentState(ApartmentState.STA)
                    thread1.IsBackground = True
                    thread1.Start(strItem)

                Next item
            Else
                MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.brariren.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")


                Exit Sub
            End If
        Catch ex As Exception
            ' Any failure in the lookup or in starting a thread shows the connection message and
            ' closes the window.
            MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.brariren.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")

            Me.Close()
        End Try

    End Sub
    ' strItem comes with the thread: by the time it runs, the field names the last chosen item.
    Sub downloadmap(ByVal strItem As Object)
        Try
            Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
            Dim target As FTP = New FTP()

            target.Connect(remoteHost, remoteUser, remotePass)
            target.ChangeDir(remotePathMap)

            ' strItem arrives as Object and is joined as text, so an ID of "17" requests 17.jpm
            ' from map/files.
            target.OpenDownload("brariren\map\", strItem & ".jpm", True)
            While target.DoDownload() > 0
                perc = CInt((target.BytesTotal * 100) / target.FileSize)
                Me.Dispatcher.Invoke(New DownloadFilesDelegate(AddressOf FILLDownloadbar), CInt(target.BytesTotal * 100 / target.FileSize))
                Console.Write("Downloading: {0}/{1} {2}%", target.BytesTotal, target.FileSize, perc & vbCr)
                Console.Out.Flush()
            End While

            Console.WriteLine("")

            ' Order after a completed transfer: clear the list, restore the buttons (addfile runs
            ' here), record the map in index.idx, and finally let checkfile rebuild the list from
            ' map.idx.
            Me.Dispatcher.Invoke(New ClearListView(AddressOf ClearListItem))

            Me.Dispatcher.Invoke(New EnableDownload(AddressOf EnableDownloadButton))

            Call adddownloadfiletoindex(strItem)

            Call checkfile()
        Catch ex As Exception
            ' The partial map stays: a later download of it (View All Files) resumes it.
            Me.Dispatcher.Invoke(New DownloadError(AddressOf DownloadFailed), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' After a failed fetch the buttons come back, and the user is told why.
    ''' </summary>
    Protected Delegate Sub DownloadError(ByVal message As String)
    ''' <summary>
    ''' Reached through the DownloadError delegate, so it runs on the UI thread even though the
    ''' failure happened on a download thread.
    ''' </summary>
    Sub DownloadFailed(ByVal message As String)
        DownloadSelectedItem.IsEnabled = True
        CheckNewUpdate.IsEnabled = True
        MsgBox(message, MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "Brariren")
    End Sub
    Sub ClearListItem()
        ListItem.Items.Clear()
    End Sub
    ''' <summary>
    ''' Copies the NameFile and ID of one map.idx row, found by its ID, into a new row of index.idx.
    ''' This keeps a record of what has been downloaded.
    ''' </summary>
    Sub adddownloadfiletoindex(ByVal strItem As String)
        ' With Resume Next, a failing step is skipped and the next one still runs. Nothing here
        ' reports an error to the caller.
        On Error Resume Next

        Dim DB As New ADODB.Connection
        Dim rs As New ADODB.Recordset

        Dim STRSQL As String = String.Empty
        Dim StrOLEDB As String = String.Empty

        Dim sFile As String = Nothing
        Dim sID As String = Nothing


        Call unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\map.idx")
        StrOLEDB = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\map\map.idx"
        DB.Open(StrOLEDB)

        ' The ID is inserted without quotes and compared as a number, for example "17" gives WHERE
        ' ( ID = 17 ).
        STRSQL = " SELECT * FROM  listfile where ( ID = " & strItem & " )"
        rs.Open(STRSQL, DB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        rs.MoveFirst()
        Dim i As Integer
        For i = 1 To rs.RecordCount
            sFile = Trim(CStr(rs.Fields.Item("NameFile").Value))
            sID = Trim(CStr(rs.Fields.Item("ID").Value))
        Next
        rs.Close()
        DB.Close()
        Call unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\map.idx")


        Call unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")
        StrOLEDB = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx"
        DB.Open(StrOLEDB)

        STRSQL = " SELECT * FROM  listfile"
        rs.Open(STRSQL, DB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


        ' A row is appended on every completed download without looking for an existing one, so
        ' downloading the same map twice adds two rows.
        rs.AddNew()
        rs.Fields("NameFile").Value = sFile
        rs.Fields("ID").Value = sID
        rs.Update()

        rs.Close()
        DB.Close()
        Call unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\map\index.idx")


    End Sub

    ''' <summary>
    ''' When a connection is available, this deletes the local map.idx and starts loadDB on a
    ''' background STA thread to fetch a new one. Otherwise it only shows a message.
    ''' </summary>
    Private Sub CheckNewUpdate_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckNewUpdate.Click
        If IsConnectionAvailable() = True Then
            On Error Resume Next
            Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
            ListItem.Items.Clear()
            ListItem.FlowDirection = Windows.FlowDirection.RightToLeft

            If My.Computer.FileSystem.FileExists(path & "map.idx") Then
                ' Removing the old index first means map.idx is present afterwards only if the new
                ' download writes it.
                My.Computer.FileSystem.DeleteFile(path & "map.idx")
            End If

            DownloadBar.Minimum = 0
            ' The range 0 to 100 matches the percentages that the download loops send to
            ' FILLDownloadbar.
            DownloadBar.Maximum = 100
            DownloadBar.Value = 0


            Dim thread1 As New Thread(AddressOf loadDB)
            thread1.SetApartmentState(ApartmentState.STA)
            thread1.IsBackground = True

            thread1.Start()
        Else
            MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.brariren.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            Exit Sub
        End If


    End Sub
    ''' <summary>
    ''' Checking the box lists every map in map.idx, including ones already on disk, so a map can be
    ''' downloaded again.
    ''' </summary>
    Private Sub CheckFileExist_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckFileExist.Checked
        CheckFileExist.Content = "View All Files"
        CheckNewUpdate.IsEnabled = True
        DownloadSelectedItem.IsEnabled = True
        addallfile()
    End Sub

    ''' <summary>
    ''' Unchecking returns to listing only the maps whose .jpm file is missing.
    ''' </summary>
    Private Sub CheckFileExist_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckFileExist.Unchecked
        CheckFileExist.Content = "Check new files"
        CheckNewUpdate.IsEnabled = True
        DownloadSelectedItem.IsEnabled = True
        Call addfile()
    End Sub
    ''' <summary>
    ''' Works like checkfile but runs on the calling thread, which is the UI thread in every shown
    ''' caller. It clears the list directly, and when no map is missing it shows the message and
    ''' closes the window.
    ''' </summary>
    Sub addfile()
        Try
            ListItem.Items.Clear()


            Dim i As Integer
            Dim countaddFile As Integer

            Dim DB As New ADODB.Connection
            Dim rs As New ADODB.Recordset

            Dim STRSQL As String = String.Empty
            Dim StrOLEDB As String = String.Empty

            Call unlock(path & "map.idx")
            StrOLEDB = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "map.idx"
            DB.Open(StrOLEDB)

            STRSQL = " SELECT * FROM  ListFile"
            rs.Open(STRSQL, DB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            countaddFile = 0

            For i = 1 To rs.RecordCount
                If My.Computer.FileSystem.FileExists(path & Trim(Str(rs.Fields.Item("ID").Value)) & ".jpm") <> True Then
                    countaddFile = countaddFile + 1
                    Dim message As String = CStr(rs.Fields.Item("NameFile").Value)
                    Me.Dispatcher.Invoke(New addfiletolistitem(AddressOf addFiletoList), message)
                End If
                rs.MoveNext()
            Next
            rs.Close()
            DB.Close()
            Call unlock(path & "map.idx")

            ' Closing here also ends the window when the load event or an update finds nothing
            ' left to download.
            If countaddFile = 0 Then
                MsgBox("نقشه‌ها بطور کامل نصب شده‌اند و فایل جدیدی برای دانلود وجود ندارد", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
                Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
                Me.Close()
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills the list directly with every NameFile in map.idx, with no file check. Errors are
    ''' ignored, so a failure leaves the list partly filled.
    ''' </summary>
    Sub addallfile()
        Try
            ListItem.Items.Clear()


            Dim i As Integer


            Dim DB As New ADODB.Connection
            Dim rs As New ADODB.Recordset

            Dim STRSQL As String = String.Empty
            Dim StrOLEDB As String = String.Empty

            Call unlock(path & "map.idx")
            StrOLEDB = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "map.idx"
            DB.Open(StrOLEDB)

            STRSQL = " SELECT * FROM  ListFile"
            rs.Open(STRSQL, DB, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            For i = 1 To rs.RecordCount
                ListItem.Items.Add(rs.Fields.Item("NameFile").Value)
                rs.MoveNext()
            Next
            rs.Close()
            DB.Close()
            Call unlock(path & "map.idx")

        Catch ex As Exception
        End Try
    End Sub
End Class
