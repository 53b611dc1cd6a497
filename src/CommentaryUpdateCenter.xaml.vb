Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports Telerik.Windows.Controls
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Shapes
Imports ADODB
Imports System.Net.Sockets

Partial Public Class CommentaryUpdateCenter
    Inherits System.Windows.Window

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

    Private checkend As Boolean = False
    Private change As Boolean = False
    Dim path As String = System.AppDomain.CurrentDomain.BaseDirectory & "Brariren\commentary\"
    Dim perc As Integer = 0
    Private itm As System.Windows.Controls.ListViewItem
    Private strItem As String
    ''' <summary>
    ''' The change flag is raised only when a commentary download starts, so closing the window
    ''' after merely browsing the list shows no notice.
    ''' </summary>
    Private Sub CommentaryUpdateCenter_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If change Then
            MsgBox(" جهت انجام تغییرات، لطفا از نرم‌افزار مژده خارج شوید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
        End If
    End Sub
#Region "form loaded"

    ''' <summary>
    ''' Probes the local index by opening and closing a Jet connection; any exception in the block,
    ''' including one from fillremote, deletes commentary.idx. A damaged index is therefore
    ''' discarded, and the list stays empty until the user downloads a fresh index.
    ''' </summary>
    Private Sub Window_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            fillremote()
            ListItem.Items.Clear()
            ListItem.FlowDirection = FlowDirection.RightToLeft
            If My.Computer.FileSystem.FileExists(path & "commentary.idx") Then
                unlock(path & "commentary.idx")
                Dim cn As New Connection
                Dim connStr As String = String.Empty
                connStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "commentary.idx"

                cn.Open(connStr)
                cn.Close()
                unlock(path & "commentary.idx")

            End If
        Catch ex As Exception
            unlock(path & "commentary.idx")
            My.Computer.FileSystem.DeleteFile(path & "commentary.idx")
        End Try


    End Sub
#End Region

    ''' <summary>
    ''' Runs on the background thread started by CheckNewUpdate_Click. It fetches commentary.idx
    ''' from the remote commentary/files folder, and every control update goes through
    ''' Dispatcher.Invoke because the controls belong to the UI thread. On success it re-enables the
    ''' buttons and then rebuilds the list.
    ''' </summary>
    Private Sub loadDB()
        Try
            Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
            remotePath = "commentary/files"

            remotePort = 21
            debug = False
            logined = False
            targetFileName = Nothing
            Dim client As FTPLib.FTP = New FTPLib.FTP()
            client.Connect(remoteHost, remoteUser, remotePass)
            client.ChangeDir(remotePath)
            perc = 0
            client.OpenDownload("brariren\commentary\", "commentary.idx", True)
            While (client.DoDownload > 0)
                ' VB's / operator yields a fractional result, so 300 of 1200 bytes gives 25.0;
                ' CInt then rounds it to the integer that the 0..100 progress bar expects.
                perc = CInt(client.BytesTotal * 100 / client.FileSize)
                Me.Dispatcher.Invoke(New Updatedelegate(AddressOf FILLDownloadbar), CInt(client.BytesTotal * 100 / client.FileSize))
                System.Console.Write("Downloading: {0}/{1} {2}%", client.BytesTotal, client.FileSize, perc & vbCr)
                System.Console.Out.Flush()
            End While
            System.Console.WriteLine("")
            ' The order is significant. EnableDownloadButton shows the success notice first, and
            ' checknewfileforupdate may then disable the buttons again if checkfile finds nothing
            ' new.
            Me.Dispatcher.Invoke(New EnableDownload(AddressOf EnableDownloadButton))
            Me.Dispatcher.Invoke(New checknewfile(AddressOf checknewfileforupdate))
        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
            ' The exception text is shown to the user, and the buttons come back so another
            ' attempt can be made.
            Me.Dispatcher.Invoke(New DownloadError(AddressOf DownloadFailed), ex.Message)
        End Try
    End Sub
    Protected Delegate Sub Updatedelegate(ByVal progress As Integer)
    Public Sub FILLDownloadbar(ByVal PERCENT As Integer)
        Me.DownloadBar.Value = PERCENT
    End Sub

#Region "checknewfileforupdate"
    ''' <summary>
    ''' Fills ListItem with the comment text of each ListFile row whose NameFile plus .cem is
    ''' missing from the local folder. For example, with rows A, B and C where only A.cem exists,
    ''' the list shows the comments of B and C, and countnewfile ends at 2.
    ''' </summary>
    Public Sub checkfile()
        Try
            ListItem.Items.Clear()
            Dim conn As New Connection
            Dim cmd As New Recordset
            Dim strSQL As String = String.Empty
            Dim CnnString As String = String.Empty
            ' With no index on disk, the list simply stays cleared.
            If My.Computer.FileSystem.FileExists(path & "commentary.idx") = False Then
                Exit Sub
            End If
            unlock(path & "commentary.idx")
            CnnString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "commentary.idx"
            conn.Open(CnnString)
            strSQL = " SELECT * FROM  ListFile"

            ' The keyset cursor makes RecordCount a real row count, which bounds the loop below.
            cmd.Open(strSQL, conn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            Dim countnewfile As Integer = 0
            Dim i As Integer
            For i = 1 To cmd.RecordCount
                ' Trim strips padding from the stored name before the file path is built.
                If Not My.Computer.FileSystem.FileExists(path & Trim(cmd.Fields("Namefile").Value) & ".cem") Then
                    countnewfile += 1
                    ' Dispatcher.Invoke runs synchronously, so items appear in table order. Each
                    ' added item also re-enables DownloadSelectedItem through addFiletoList.
                    Me.Dispatcher.Invoke(New addfiletolistitem(AddressOf addFiletoList), CStr(cmd.Fields("comment").Value))
                End If

                cmd.MoveNext()
            Next

            cmd.Close()
            conn.Close()
            unlock(path & "commentary.idx")
            ' When every listed file is already installed, the user is told so and both download
            ' buttons are disabled, leaving only the checkbox usable.
            If countnewfile = 0 Then
                MsgBox("فایل‌های مربوط به کتاب‌های تفسیر و راهنما بطور کامل نصب شده‌اند و فایل جدیدی برای دانلود وجود ندارد", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
                Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lists the comment text of every ListFile row, whether or not its .cem file exists locally.
    ''' It uses the same index-opening steps as checkfile.
    ''' </summary>
    Public Sub addfile()
        Try
            ListItem.Items.Clear()
            Dim conn As New Connection
            Dim cmd As New Recordset
            Dim strSQL As String = String.Empty
            Dim CnnString As String = String.Empty
            If My.Computer.FileSystem.FileExists(path & "commentary.idx") = False Then
                Exit Sub
            End If
            unlock(path & "commentary.idx")
            CnnString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path & "commentary.idx"

            conn.Open(CnnString)

            strSQL = " SELECT * FROM  ListFile"

            cmd.Open(strSQL, conn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            Dim countnewfile As Integer = 0

            Dim i As Integer
            For i = 1 To cmd.RecordCount

                Me.Dispatcher.Invoke(New addfiletolistitem(AddressOf addFiletoList), CStr(cmd.Fields("comment").Value))
                countnewfile = countnewfile + 1
                cmd.MoveNext()
            Next

            cmd.Close()
            conn.Close()
            unlock(path & "commentary.idx")
        Catch ex As Exception

        End Try

    End Sub
    Protected Delegate Sub checknewfile()
    ''' <summary>
    ''' The checkbox chooses the view. Unchecked lists every entry in the index, while checked lists
    ''' only the entries not yet installed.
    ''' </summary>
    Public Sub checknewfileforupdate()

        If CheckFileExist.IsChecked = False Then
            addfile()
        Else
            checkfile()
        End If
    End Sub
#End Region

    Protected Delegate Sub DisableDownload()
    ''' <summary>
    ''' CheckFileExist is left untouched here; callers that need it disabled do that themselves.
    ''' </summary>
    Public Sub DisableDownloadButton()
        DownloadSelectedItem.IsEnabled = False
        CheckNewUpdate.IsEnabled = False
    End Sub

    Protected Delegate Sub EnableDownload()
    ''' <summary>
    ''' Unlike DisableDownloadButton, this also re-enables CheckFileExist, undoing what the two
    ''' click handlers disabled.
    ''' </summary>
    Public Sub EnableDownloadButton()
        DownloadSelectedItem.IsEnabled = True
        CheckNewUpdate.IsEnabled = True
        CheckFileExist.IsEnabled = True
        MsgBox("دانلود با موفقیت بپایان رسید", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
    End Sub

    ''' <summary>
    ''' After a failed fetch the buttons come back, and the user is told why.
    ''' </summary>
    Protected Delegate Sub DownloadError(ByVal message As String)
    Public Sub DownloadFailed(ByVal message As String)
        DownloadSelectedItem.IsEnabled = True
        CheckNewUpdate.IsEnabled = True
        CheckFileExist.IsEnabled = True
        MsgBox(message, MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "Brariren")
    End Sub

#Region "checknewfileforupdate"

    Protected Delegate Sub addfiletolistitem(ByVal value As String)
    ''' <summary>
    ''' Enabling the download button on each add means a non-empty list always has it enabled, even
    ''' after checkfile or CheckFileExist_Checked turned it off.
    ''' </summary>
    Public Sub addFiletoList(ByVal value As String)
        ListItem.Items.Add(value)
        DownloadSelectedItem.IsEnabled = True
    End Sub


#End Region


    ''' <summary>
    ''' For each selected entry, this maps its displayed comment back to a NameFile through the
    ''' local index, removes any existing copy, and starts a separate background download. All the
    ''' threads run at once and share perc and DownloadBar.
    ''' </summary>
    Private Sub DownloadSelectedItem_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles DownloadSelectedItem.Click
        Try
            If IsConnectionAvailable() Then
                Call fillremote()
                For Each Item As Object In ListItem.SelectedItems
                    change = True
                    CheckFileExist.IsEnabled = False
                    remotePath = "commentary/files"
                    strItem = TryCast(Item, String)
                    Dim conn As New Connection
                    Dim cmd As New Recordset
                    Dim strSQL As String = String.Empty
                    Dim connStr As String = String.Empty

                    unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx")
                    connStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx"
                    conn.Open(connStr)
                    ' Single quotes are doubled so that a comment such as O'Brien becomes O''Brien
                    ' inside the SQL literal.
                    strSQL = " SELECT * FROM  listfile where ( comment ='" & Replace(strItem, "'", "''") & "' )"

                    cmd.Open(strSQL, conn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                    cmd.MoveFirst()
                    Dim i As Integer
                    ' If several rows share the comment text, the last one read wins. The loop
                    ' overwrites strItem with the stored file name, replacing the displayed text.
                    For i = 1 To cmd.RecordCount
                        strItem = Trim(cmd.Fields("NameFile").Value)
                    Next
                    cmd.Close()
                    conn.Close()
                    unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx")

                    ' Names that would resolve outside the commentary folder are skipped without
                    ' any message, and the remaining selections still proceed.
                    If Not IsInsideCommentaryFolder(strItem) Then
                        Continue For
                    End If

                    ' The old copy is removed first so the download writes a fresh file rather
                    ' than keeping stale content.
                    If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory & "brariren\Commentary\" & strItem & ".cem") Then
                        My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory & "brariren\Commentary\" & strItem & ".cem")
                    End If
                    DownloadBar.Value = 0
                    remotePort = 21
                    debug = False
                    logined = False
                    targetFileName = Nothing
                    Dim myThreadDelegate1 As New System.Threading.ParameterizedThreadStart(AddressOf downloadcommentary)
                    Dim DownloadThread As New System.Threading.Thread(myThreadDelegate1)
                    DownloadThread.SetApartmentState(System.Threading.ApartmentState.STA)
                    DownloadThread.IsBackground = True
                    ' The file name is passed as the thread argument. This gives each thread its
                    ' own value even though the strItem field changes on the next pass of the
                    ' loop.
                    DownloadThread.Start(strItem)
                Next
            Else
                MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.downloads.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception in the loop, including a database error, shows the connection notice
            ' and closes the whole window.
            MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.downloads.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            Me.Close()
        End Try
    End Sub
    ' strItem comes with the thread: by the time it runs, the field names the last chosen item.
    Public Sub downloadcommentary(ByVal strItem As Object)
        ' Fetches one .cem file from remotePath into the local commentary folder. Completion
        ' clears the list, restores the buttons and rebuilds the list, so that with several
        ' parallel downloads each finished one refreshes it again.
        Try
            change = True
            Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))
            Dim client As FTPLib.FTP = New FTPLib.FTP()
            client.Connect(remoteHost, remoteUser, remotePass)
            client.ChangeDir(remotePath)

            ' strItem is typed Object here; the & operator turns it into text before the .cem
            ' extension is appended.
            client.OpenDownload("brariren\Commentary\", strItem & ".cem", True)
            While (client.DoDownload > 0)
                perc = CInt(client.BytesTotal * 100 / client.FileSize)
                Me.Dispatcher.Invoke(New DownloadFilesDelegate(AddressOf FILLDownloadbar), CInt(client.BytesTotal * 100 / client.FileSize))
                System.Console.Write("Downloading: {0}/{1} {2}%", client.BytesTotal, client.FileSize, perc & vbCr)
                System.Console.Out.Flush()
            End While
            System.Console.WriteLine("")
            ' The list is cleared before checknewfileforupdate refills it, so the entry that was
            ' just installed disappears from the filtered view.
            Me.Dispatcher.Invoke(New ClearListView(AddressOf ClearListItem))
            Me.Dispatcher.Invoke(New EnableDownload(AddressOf EnableDownloadButton))

            Me.Dispatcher.Invoke(New checknewfile(AddressOf checknewfileforupdate))

        Catch ex As Exception
            ' A partial file would pass for an installed commentary, so it goes.
            If My.Computer.FileSystem.FileExists("brariren\Commentary\" & strItem & ".cem") Then My.Computer.FileSystem.DeleteFile("brariren\Commentary\" & strItem & ".cem")
            Me.Dispatcher.Invoke(New DownloadError(AddressOf DownloadFailed), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes both the folder and the candidate file path with GetFullPath and requires the
    ''' folder as a prefix, compared ordinally and ignoring case. Because baseDir ends in a
    ''' separator, a path in a sibling folder such as commentary2\a.cem does not match. A name
    ''' containing ..\..\ resolves above the folder and also fails.
    ''' </summary>
    Private Function IsInsideCommentaryFolder(ByVal name As String) As Boolean
        Try
            Dim baseDir As String = System.IO.Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\")
            Dim fullPath As String = System.IO.Path.GetFullPath(baseDir & name & ".cem")
            Return fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Characters that GetFullPath rejects raise an exception, so such names count as
            ' outside the folder.
            Return False
        End Try
    End Function

    Protected Delegate Sub ClearListView()
    Public Sub ClearListItem()
        ListItem.Items.Clear()

    End Sub
#Region "downloadbar"

    ''' <summary>
    ''' Looks up the ListFile row whose comment equals the current strItem field and copies its
    ''' NameFile, ID and comment values. It then appends a new row carrying those same three values.
    ''' With several matches the last row read supplies the values; with none, the three values stay
    ''' Nothing.
    ''' </summary>
    Public Sub adddownloadfiletoindex()

        Dim cn As New Connection

        Dim cmd As New Recordset
        Dim strSQL As String = String.Empty
        Dim connStr As String = String.Empty
        Dim NameFile As String = Nothing
        Dim fileId As String = Nothing
        Dim comment As String = Nothing

        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx")
        connStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx"
        cn.Open(connStr)
        strSQL = " SELECT * FROM  listfile where ( comment ='" & Replace(strItem, "'", "''") & "' )"
        cmd.Open(strSQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        cmd.MoveFirst()
        Dim i As Integer
        For i = 1 To cmd.RecordCount
            NameFile = Trim(cmd.Fields("NameFile").Value)
            fileId = Trim(cmd.Fields("ID").Value)
            comment = Trim(cmd.Fields("comment").Value)

        Next
        cmd.Close()
        cn.Close()
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx")
        ' The same connection and recordset objects are reopened after being closed, this time
        ' over the whole table, so that AddNew can append a row.
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx")
        connStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx"
        cn.Open(connStr)
        strSQL = " SELECT * FROM  listfile"
        cmd.Open(strSQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        cmd.AddNew()
        cmd.Fields("NameFile").Value = NameFile
        cmd.Fields("ID").Value = fileId
        cmd.Fields("comment").Value = comment

        ' The row is written only when Update runs; the optimistic lock takes effect at this point
        ' rather than when AddNew is called.
        cmd.Update()
        cmd.Close()
        cn.Close()
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\commentary\commentary.idx")
    End Sub
#End Region


    Protected Delegate Sub DownloadFilesDelegate(ByVal progress As Integer)

    ''' <summary>
    ''' Starts a complete refresh. The local index is deleted so that loadDB downloads a new one,
    ''' the progress bar is reset to match perc's 0..100 range, and the fetch runs on a background
    ''' STA thread.
    ''' </summary>
    Private Sub CheckNewUpdate_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckNewUpdate.Click
        Try
            If IsConnectionAvailable() Then
                CheckFileExist.IsEnabled = False

                ' Called from the UI thread, Dispatcher.Invoke runs the delegate directly, so the
                ' buttons are disabled before the thread starts.
                Me.Dispatcher.Invoke(New DisableDownload(AddressOf DisableDownloadButton))

                ListItem.Items.Clear()
                ListItem.FlowDirection = FlowDirection.RightToLeft

                If My.Computer.FileSystem.FileExists(path & "commentary.idx") Then
                    My.Computer.FileSystem.DeleteFile(path & "commentary.idx")
                End If
                DownloadBar.Minimum = 0
                DownloadBar.Maximum = 100
                DownloadBar.Value = 0
                Dim myThreadDelegate1 As New System.Threading.ThreadStart(AddressOf loadDB)
                Dim DownloadThread As New System.Threading.Thread(myThreadDelegate1)
                DownloadThread.SetApartmentState(System.Threading.ApartmentState.STA)
                DownloadThread.IsBackground = True
                ' IsBackground lets the application exit without waiting for an unfinished
                ' download.
                DownloadThread.Start()
            Else
                MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.downloads.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.downloads.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Switches to the missing-files view. Both buttons are disabled first, and addFiletoList turns
    ''' DownloadSelectedItem back on for each missing entry that checkfile adds, while
    ''' CheckNewUpdate stays off.
    ''' </summary>
    Private Sub CheckFileExist_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckFileExist.Checked
        CheckFileExist.Content = "View All Files"
        CheckNewUpdate.IsEnabled = False
        DownloadSelectedItem.IsEnabled = False
        Call checkfile()

    End Sub

    ''' <summary>
    ''' Returns to the full list and re-enables both buttons before addfile repopulates it.
    ''' </summary>
    Private Sub CheckFileExist_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CheckFileExist.Unchecked
        CheckFileExist.Content = "Check new files"
        CheckNewUpdate.IsEnabled = True
        DownloadSelectedItem.IsEnabled = True
        Call addfile()

    End Sub


End Class
