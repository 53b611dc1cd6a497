' Lists the Bible translation files recorded in a local Jet database index, bible.idx, and fetches
' that index and the chosen .bem files over FTP. The refresh button deletes the index and starts
' loadDB on a background thread. The download button maps each selected list entry, which shows a
' row's comment text, back to its NameFile and starts downloadbible on its own thread. Worker
' threads reach the window only through Dispatcher.Invoke with the delegates declared at the end.
' After each finished transfer, checknewfileforupdate rebuilds the list with checkfile or addfile,
' depending on the CheckFileExist box. The code calls EncryptFile.unlock on the index before
' opening it and again after closing it.
Imports Telerik.Windows.Controls
Imports System
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Public Class BibleUpdateCenter
    ''' <summary>
    ''' Passed to ChangeDir by loadDB and downloadbible on their worker threads, so it must be set
    ''' before those threads start.
    ''' </summary>
    Public remotePath As String
    Public mes As String
    Public remotePort As Integer
    Public bytes As Integer
    Public clientSocket As Socket
    Public retValue As Integer
    Public debug As Boolean
    Public logined As Boolean
    Public reply As String
    Public BLOCK_SIZE As Integer = 512
    ''' <summary>
    ''' Field initializers run in declaration order, so BLOCK_SIZE is already 512 here and New
    ''' Byte(511) gives 512 elements.
    ''' </summary>
    Public buffer As Byte() = New Byte(BLOCK_SIZE - 1) {}
    Public ASCII As Encoding = Encoding.ASCII
    Public targetFileName As String
    Public SourceFileName As String
    Public folderpath As String
    Public UplStr As String
    Dim flags As Boolean = True
    Private count As Integer
    Private filesize As Long
    Private lenfile As Long
    Private checkend As Boolean = False
    ''' <summary>
    ''' Set by DownloadSelectedItem_Click once any download starts; the Closed handler then asks the
    ''' user to leave the program so the changes apply.
    ''' </summary>
    Dim change As Boolean = False
    ''' <summary>
    ''' File names and extensions are appended directly to this folder, so it keeps its trailing
    ''' backslash.
    ''' </summary>
    Dim path As String = AppDomain.CurrentDomain.BaseDirectory & "Brariren\bible\"
    ''' <summary>
    ''' Last progress percentage, written by whichever worker thread is downloading and echoed to
    ''' the console.
    ''' </summary>
    Dim perc As Integer = 0

    Private Sub BibleUpdateCenter_Closed(sender As System.Object, e As System.EventArgs) Handles Me.Closed
        If change = True Then
            MsgBox("جهت انجام تغییرات، لطفا از نرم‌افزار خارج شوید.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
        End If
    End Sub

    Private Sub Window_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' The index is opened and closed at once only to see that it is a readable database; any
        ' exception lands in the catch, which deletes it so a fresh copy must be fetched with the
        ' refresh button.
        Try
            Call Variable.fillremote()
            Me.ListItem.Items.Clear()
            Me.ListItem.FlowDirection = Windows.FlowDirection.LeftToRight
            If My.Computer.FileSystem.FileExists(path & "bible.idx") Then
                Call EncryptFile.unlock(path & "bible.idx")
                Dim adoConn As ADODB.Connection = New ADODB.Connection
                Dim strConnection As String = String.Empty
                strConnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "bible.idx"
                adoConn.Open(strConnection)
                adoConn.Close()
                Call EncryptFile.unlock(path & "bible.idx")
                ' With the box unchecked, nothing is listed on load; rows appear only after
                ' checking it or refreshing.
                If Me.CheckFileExist.IsChecked = False Then
                Else
                    Call checkfile()
                End If
            End If
        Catch ex As Exception
            Call EncryptFile.unlock(path & "bible.idx")
            My.Computer.FileSystem.DeleteFile(path & "bible.idx")
        End Try
    End Sub

    ''' <summary>
    ''' Worker-thread body started by CheckNewUpdate_Click. It fetches a fresh bible.idx, then has
    ''' the UI thread re-enable the buttons and rebuild the list.
    ''' </summary>
    Private Sub loadDB()
        Try
            Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
            remotePath = "bible/files"
            remotePort = 21
            debug = False
            logined = False
            targetFileName = Nothing
            Dim client As New FTPLib.FTP()
            client.Connect(Variable.remoteHost, Variable.remoteUser, Variable.remotePass)
            client.ChangeDir(remotePath)
            perc = 0
            client.OpenDownload("Brariren\bible\", "bible.idx", True)

            While client.DoDownload() > 0
                ' With BytesTotal 300 and FileSize 1200, this gives 300*100/1200 = 25.0. The /
                ' operator divides as Double, so the value is rounded when stored in the Integer
                ' field and again by CInt for the bar.
                Me.perc = (client.BytesTotal * 100 / client.FileSize)
                Dispatcher.Invoke(New Updatedelegate(AddressOf FILLDownloadbar), CInt(client.BytesTotal * 100 / client.FileSize))
                Console.Write("Downloading: {0}/{1} {2}%", client.BytesTotal, client.FileSize, perc & vbCr)
                Console.Out.Flush()
            End While
            Console.WriteLine("")
            ' Buttons come back before the list is rebuilt, so checkfile can disable the download
            ' button again when nothing is missing.
            Dispatcher.Invoke(New EnableDownload(AddressOf EnableDownloadButton))
            Dispatcher.Invoke(New checknewfile(AddressOf checknewfileforupdate))
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' The index was deleted before this thread started, so after a failure the list stays
            ' empty until a later refresh succeeds.
            Dispatcher.Invoke(New DownloadError(AddressOf DownloadFailed), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Target of both Integer delegates; it runs on the UI thread, and CheckNewUpdate_Click sets
    ''' the bar's 0 to 100 range.
    ''' </summary>
    Public Sub FILLDownloadbar(ByVal PERCENT As Integer)
        DownloadBar.Value = PERCENT
    End Sub
    ''' <summary>
    ''' Lists only index rows whose translation exists locally neither as .bem nor as .bemx, showing
    ''' each row's comment text in Namefile order.
    ''' </summary>
    Public Sub checkfile()
        ' Any database or file error is swallowed, which keeps whatever rows were added before it.
        Try
            Me.ListItem.Items.Clear()

            Dim adoConn As ADODB.Connection = New ADODB.Connection
            Dim adoRS As ADODB.Recordset = New ADODB.Recordset
            Dim strsql As String = String.Empty
            Dim strConnection As String = String.Empty
            Dim i As Integer
            Dim Record As Integer
            ' With no index, the method leaves early, so the list stays empty and no message is
            ' shown.
            If Not My.Computer.FileSystem.FileExists(path & "bible.idx") Then
                Exit Sub
            Else
                Call EncryptFile.unlock(path & "bible.idx")

                strConnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "bible.idx"
                adoConn.Open(strConnection)

                strsql = " SELECT * FROM  ListFile order by Namefile "
                ' A keyset cursor makes RecordCount return the real row count, which the
                ' For loop depends on. A forward-only cursor returns -1.
                adoRS.Open(strsql, adoConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                Record = 0

                For i = 1 To adoRS.RecordCount
                    ' Namefile is trimmed before it is joined to the folder and extension; a row
                    ' named abc is skipped if either abc.bem or abc.bemx exists.
                    If Not My.Computer.FileSystem.FileExists(path & Trim(adoRS.Fields("Namefile").Value) & ".bem") And Not My.Computer.FileSystem.FileExists(path & Trim(adoRS.Fields("Namefile").Value) & ".bemx") Then

                        Record = Record + 1
                        ' Invoke runs the call directly when already on the UI thread, and
                        ' addFiletoList also re-enables the download button.
                        Dispatcher.Invoke(New addfiletolistitem(AddressOf addFiletoList), CStr(adoRS.Fields("comment").Value))
                    End If
                    adoRS.MoveNext()
                Next i
                adoRS.Close()
                adoConn.Close()
                Call EncryptFile.unlock(path & "bible.idx")
            End If
            ' Zero means every row was already installed, or the index had no rows; the download
            ' button is then disabled because nothing is left to fetch.
            If Record = 0 Then
                MsgBox("تمام فایل‌های مربوط به ترجمه‌های کتاب مقدس نصب شده‌اند و فایل جدیدی برای دانلود وجود ندارد", MsgBoxStyle.Information, "Brariren")
                Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lists every index row's comment, installed or not. Unlike checkfile, it shows no message on
    ''' an empty list and has no handler, so an unreadable index throws to the caller.
    ''' </summary>
    Public Sub addfile()
        Me.ListItem.Items.Clear()

        Dim adoConn As ADODB.Connection = New ADODB.Connection
        Dim adoRS As ADODB.Recordset = New ADODB.Recordset
        Dim strsql As String = String.Empty
        Dim strConnection As String = String.Empty
        Dim i As Integer
        Dim count As Integer
        If Not My.Computer.FileSystem.FileExists(path & "bible.idx") Then
        Else
            Call EncryptFile.unlock(path & "bible.idx")

            strConnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "bible.idx"
            adoConn.Open(strConnection)

            strsql = " SELECT * FROM  ListFile order by Namefile "
            adoRS.Open(strsql, adoConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


            count = 0
            For i = 1 To adoRS.RecordCount

                Dispatcher.Invoke(New addfiletolistitem(AddressOf addFiletoList), CStr(adoRS.Fields("comment").Value))
                count = count + 1
                adoRS.MoveNext()
            Next i
            adoRS.Close()
            adoConn.Close()
            Call EncryptFile.unlock(path & "bible.idx")
        End If

    End Sub
    ''' <summary>
    ''' Called through the dispatcher after each transfer so the list matches the box: checked lists
    ''' missing files only, unchecked lists all.
    ''' </summary>
    Public Sub checknewfileforupdate()
        If Me.CheckFileExist.IsChecked = False Then
            addfile()
        Else
            checkfile()
        End If
    End Sub

    ''' <summary>
    ''' Leaves CheckFileExist as it is; the click handlers disable that box themselves while a
    ''' transfer runs.
    ''' </summary>
    Public Sub DisableDownloadButton()
        Me.DownloadSelectedItem.IsEnabled = False
        Me.CheckNewUpdate.IsEnabled = False


    End Sub
    ''' <summary>
    ''' Called after each completed transfer, so the success message appears once per file when
    ''' several are downloaded.
    ''' </summary>
    Public Sub EnableDownloadButton()
        Me.DownloadSelectedItem.IsEnabled = True
        Me.CheckNewUpdate.IsEnabled = True
        Me.CheckFileExist.IsEnabled = True
        MsgBox("دانلود با موفقیت به پایان رسید", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
    End Sub
    ''' <summary>
    ''' After a failed fetch the buttons come back, and the user is told why.
    ''' </summary>
    Public Sub DownloadFailed(ByVal message As String)
        Me.DownloadSelectedItem.IsEnabled = True
        Me.CheckNewUpdate.IsEnabled = True
        Me.CheckFileExist.IsEnabled = True
        MsgBox(message, MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "Brariren")
    End Sub
    Private itm As System.Windows.Controls.ListViewItem
    ''' <summary>
    ''' Shared with adddownloadfiletoindex; the click handler first stores the selected comment text
    ''' here, then the matching NameFile.
    ''' </summary>
    Private strItem As String
    ''' <summary>
    ''' Any added row re-enables downloading, which undoes the disabling in CheckFileExist_Checked
    ''' whenever checkfile finds something to show.
    ''' </summary>
    Public Sub addFiletoList(ByVal value As String)
        Me.ListItem.Items.Add(value)
        Me.DownloadSelectedItem.IsEnabled = True
    End Sub
    ''' <summary>
    ''' For each selected entry, resolves its comment to a NameFile, removes any old .bem copy and
    ''' starts a separate download thread. Several selections therefore run at once, all driving the
    ''' one progress bar and the perc field.
    ''' </summary>
    Private Sub DownloadSelectedItem_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles DownloadSelectedItem.Click
        Try

            If checkinternet.IsConnectionAvailable() Then
                For Each Items As Object In Me.ListItem.SelectedItems

                    change = True

                    CheckFileExist.IsEnabled = False
                    remotePath = "bible/files"

                    strItem = TryCast(Items, String)
                    Dim adoConn As ADODB.Connection = New ADODB.Connection
                    Dim adoRS As ADODB.Recordset = New ADODB.Recordset
                    Dim strsql As String = String.Empty
                    Dim strConnection As String = String.Empty
                    EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx")
                    strConnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx"
                    adoConn.Open(strConnection)

                    ' Doubling single quotes keeps a comment such as It's inside the SQL literal:
                    ' comment ='It''s'.
                    strsql = " SELECT * FROM  listfile where ( comment ='" & Replace(strItem, "'", "''") & "' )"
                    adoRS.Open(strsql, adoConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    ' MoveFirst raises an ADO error when no row matches; the catch then shows the
                    ' connection message and closes the window.
                    adoRS.MoveFirst()

                    ' When several rows share a comment, the last one's NameFile wins.
                    For i = 1 To adoRS.RecordCount

                        strItem = Trim(adoRS.Fields("NameFile").Value)

                    Next i
                    adoRS.Close()
                    adoConn.Close()
                    EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx")

                    ' Skips a NameFile that resolves outside the bible folder, such as one
                    ' containing ..\, before anything there is deleted.
                    If Not IsInsideFolder(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\", strItem & ".bem") Then
                        Continue For
                    End If

                    ' The old copy is removed before the new transfer starts.
                    If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\" & strItem & ".bem") Then
                        My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\" & strItem & ".bem")
                    End If
                    DownloadBar.Value = 0
                    remotePort = 21
                    debug = False
                    logined = False
                    targetFileName = Nothing
                    ' downloadbible reads remotePath from its field, so it must be set before
                    ' Start; the file name goes with the thread.
                    Dim newThread As New Thread(New ParameterizedThreadStart(AddressOf downloadbible))
                    newThread.SetApartmentState(ApartmentState.STA)
                    newThread.IsBackground = True
                    newThread.Start(strItem)

                Next
            Else
                MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.bible-files.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
                Exit Sub
            End If
        Catch ex As Exception

            ' Any exception in the loop ends here and closes the window, so the remaining selected
            ' items are not processed; threads already started keep running.
            MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.bible-files.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            Me.Close()
        End Try

    End Sub
    ' strItem comes with the thread: by the time it runs, the field names the last chosen item.
    Public Sub downloadbible(ByVal strItem As Object)
        ' Runs on its own thread per file: it connects with the shared credentials and downloads
        ' the named .bem. Then, on the UI thread, it clears the list, re-enables the buttons and
        ' rebuilds the list.
        Try
            Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
            Dim client As New FTPLib.FTP()
            client.Connect(Variable.remoteHost, Variable.remoteUser, Variable.remotePass)
            client.ChangeDir(remotePath)
            ' The local folder here is relative, so it resolves against the process's current
            ' directory.
            client.OpenDownload("brariren\bible\", strItem & ".bem", True)

            While client.DoDownload() > 0
                Me.perc = (client.BytesTotal * 100 / client.FileSize)
                Dispatcher.Invoke(New DownloadFilesDelegate(AddressOf FILLDownloadbar), CInt(client.BytesTotal * 100 / client.FileSize))
                Console.Write("Downloading: {0}/{1} {2}%", client.BytesTotal, client.FileSize, perc & vbCr)
                Console.Out.Flush()
            End While
            Console.WriteLine("")
            ' Clear, then enable (with its message), then rebuild; the rebuild may disable
            ' downloading again when nothing is missing.
            Dispatcher.Invoke(New ClearListView(AddressOf ClearListItem))
            Dispatcher.Invoke(New EnableDownload(AddressOf EnableDownloadButton))
            Dispatcher.Invoke(New checknewfile(AddressOf checknewfileforupdate))
        Catch ex As Exception
            ' A partial file would pass for an installed translation, so it goes.
            If My.Computer.FileSystem.FileExists("brariren\bible\" & strItem & ".bem") Then My.Computer.FileSystem.DeleteFile("brariren\bible\" & strItem & ".bem")
            Dispatcher.Invoke(New DownloadError(AddressOf DownloadFailed), ex.Message)
        End Try
    End Sub

    Public Sub ClearListItem()
        Me.ListItem.Items.Clear()
    End Sub

    Private Function IsInsideFolder(ByVal folder As String, ByVal fileName As String) As Boolean
        Try
            ' With folder C:\A\bible and fileName ..\x.bem, full becomes C:\A\x.bem, which fails
            ' the prefix test. A rooted fileName replaces the base in Combine and fails the same
            ' way.
            Dim baseFull As String = System.IO.Path.GetFullPath(folder)
            ' Without the separator, ..\bible2\x.bem would give C:\A\bible2\x.bem, which starts
            ' with C:\A\bible and would pass.
            If Not baseFull.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                baseFull &= System.IO.Path.DirectorySeparatorChar
            End If
            Dim full As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(baseFull, fileName))
            ' The length test rejects a name that resolves to the folder itself.
            Return full.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase) AndAlso full.Length > baseFull.Length
        Catch ex As Exception
            ' Invalid characters and other path errors count as outside.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Appends a copy of the index row whose comment equals the strItem field. The first query
    ''' captures NameFile, ID and comment, trimmed, with the last match winning; the second opens
    ''' the whole table and adds a new row with them. With no match, MoveFirst raises to the caller.
    ''' </summary>
    Public Sub adddownloadfiletoindex()
        Dim adoConn As ADODB.Connection = New ADODB.Connection
        Dim adoRS As ADODB.Recordset = New ADODB.Recordset
        Dim strsql As String = String.Empty
        Dim strConnection As String = String.Empty
        Dim nameFile As String = Nothing
        Dim fileId As String = Nothing
        Dim comment As String = Nothing
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx")

        strConnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx"
        adoConn.Open(strConnection)
        strsql = " SELECT * FROM  listfile where ( comment ='" & Replace(strItem, "'", "''") & "' )"
        adoRS.Open(strsql, adoConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        adoRS.MoveFirst()

        For i = 1 To adoRS.RecordCount

            nameFile = Trim(adoRS.Fields("NameFile").Value)
            fileId = Trim(adoRS.Fields("ID").Value)
            comment = Trim(adoRS.Fields("comment").Value)
        Next i
        adoRS.Close()
        adoConn.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx")
        Call EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx")
        strConnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx"
        adoConn.Open(strConnection)
        strsql = " SELECT * FROM  listfile"

        adoRS.Open(strsql, adoConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        ' AddNew then Update writes the row through the keyset cursor under optimistic locking.
        adoRS.AddNew()
        adoRS.Fields("NameFile").Value = nameFile
        adoRS.Fields("ID").Value = fileId
        adoRS.Fields("comment").Value = comment
        adoRS.Update()
        adoRS.Close()
        adoConn.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\bible.idx")
    End Sub
    Private Sub CheckNewUpdate_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckNewUpdate.Click
        If checkinternet.IsConnectionAvailable() Then
            ' The box stays disabled until EnableDownloadButton or DownloadFailed runs on the
            ' worker's behalf.
            CheckFileExist.IsEnabled = False

            Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))

            Me.ListItem.Items.Clear()
            Me.ListItem.FlowDirection = Windows.FlowDirection.LeftToRight
            If My.Computer.FileSystem.FileExists(path & "bible.idx") Then
                ' Deleting the old index first makes loadDB write a fresh copy; if the fetch
                ' fails, no index remains until a later refresh.
                My.Computer.FileSystem.DeleteFile(path & "bible.idx")
            End If
            ' 0 to 100 matches the percentages the workers send.
            DownloadBar.Minimum = 0
            DownloadBar.Maximum = 100
            DownloadBar.Value = 0
            Dim newThread As New Thread(AddressOf loadDB)
            newThread.SetApartmentState(ApartmentState.STA)
            newThread.IsBackground = True
            newThread.Start()
        Else
            MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.bible-files.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            Exit Sub
        End If
    End Sub

    Private Sub CheckFileExist_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckFileExist.Checked
        ' Checked shows only missing files; the caption names the view the next click switches to.
        CheckFileExist.Content = "View All Files"
        CheckNewUpdate.IsEnabled = False
        DownloadSelectedItem.IsEnabled = False
        checkfile()
    End Sub

    Private Sub CheckFileExist_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckFileExist.Unchecked
        CheckFileExist.Content = "Check new files"
        ' Unchecking re-enables refresh, which the checked view keeps off.
        CheckNewUpdate.IsEnabled = True
        DownloadSelectedItem.IsEnabled = True
        addfile()
    End Sub

    ''' <summary>
    ''' These signatures match the UI methods the worker threads call through Dispatcher.Invoke;
    ''' DownloadFilesDelegate and Updatedelegate have the same shape and both point at
    ''' FILLDownloadbar.
    ''' </summary>
    Protected Delegate Sub ClearListView()
    Protected Delegate Sub DisableDownload()
    Protected Delegate Sub DownloadFilesDelegate(ByVal progress As Integer)
    Protected Delegate Sub EnableDownload()
    Protected Delegate Sub Updatedelegate(ByVal progress As Integer)
    Protected Delegate Sub addfiletolistitem(ByVal value As String)
    Protected Delegate Sub checknewfile()
    Protected Delegate Sub DownloadError(ByVal message As String)
End Class
