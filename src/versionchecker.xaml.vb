Imports System.Security.Permissions
Imports System.Windows.Threading
Imports System.Threading
Imports System.Runtime.Remoting.Messaging
Imports System.Net.Sockets
Imports System.Text
Imports System.Data.SqlClient
Imports System.IO
Imports Brariren.FTPLib
''' <summary>
''' Window that, once loaded, fetches version.xml over FTP on a worker thread, shows the transfer
''' percentage in DownloadBar, then calls CheckVersion.VersionReader and closes itself.
''' </summary>
Public Class VersionChecker

    Public remotePath As String
    Public mes As String
    Public remotePort As Integer
    Public bytes As Integer
    Public clientSocket As System.Net.Sockets.Socket
    Public retValue As Integer
    Public debug As Boolean
    Public logined As Boolean
    Public reply As String
    Public targetFileName As String
    Public SourceFileName As String
    Public folderpath As String
    Public UplStr As String
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Dim flags As Boolean = True
    Dim count As Integer
    Dim filesize As Long
    Dim lenfile As Long
    Dim checkend As Boolean = False
    Dim path As String = System.AppDomain.CurrentDomain.BaseDirectory
    Dim perc As Integer = 0
    Dim itm As ListViewItem
    Dim strItem As String
    ''' <summary>
    ''' Runs on the worker thread started in VersionChecker_Loaded, so every touch of the window
    ''' goes through Dispatcher.Invoke; Invoke waits for the UI thread, so each bar update finishes
    ''' before the next chunk is read.
    ''' </summary>
    Private Sub loadDB()

        Try

            remotePath = "brariren/files"
            remotePort = 21
            debug = False
            logined = False

            targetFileName = Nothing
            Dim client = New FTPLib.FTP
            client.Connect(remoteHost, remoteUser, remotePass)
            client.ChangeDir(remotePath)
            perc = 0
            client.OpenDownload(Nothing, "version.xml", True)
            While client.DoDownload() > 0
                ' With 2048 of 4096 bytes received this gives 50; the division yields a
                ' floating-point value that is rounded when stored in the Integer.
                perc = client.BytesTotal * 100 / client.FileSize
                Me.Dispatcher.Invoke(New Updatedelegate(AddressOf FILLDownloadbar), perc)
                ' vbCr returns the cursor to the start of the line, so each progress line
                ' overwrites the last; the WriteLine after the loop ends that line.
                Console.Write("Downloading: {0}/{1} {2}%", client.BytesTotal, client.FileSize, perc & vbCr)
                Console.Out.Flush()
            End While
            Console.WriteLine("")
            ' The version comparison runs only after the loop has ended, and it runs on the UI
            ' thread.
            Me.Dispatcher.Invoke(New Update(AddressOf checknewforupdateBrariren))

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ' Any failure, whether in connecting or in downloading, ends the check by closing the
            ' window from the UI thread, with no message box, unlike failures in
            ' VersionChecker_Loaded.
            Me.Dispatcher.Invoke(New Update(AddressOf Close))
        End Try
    End Sub

    ''' <summary>
    ''' Updatedelegate matches FILLDownloadbar, and Update matches parameterless methods such as
    ''' Close; Dispatcher.Invoke needs a delegate of the matching signature.
    ''' </summary>
    Protected Delegate Sub Updatedelegate(ByVal progress As Integer)
    Protected Delegate Sub DownloadFilesDelegate(ByVal progress As Integer)
    Protected Delegate Sub addfiletolistitem(ByVal value As String)
    Protected Delegate Sub Update()

    ''' <summary>
    ''' Expects 0 to 100, the range set on DownloadBar before the download starts.
    ''' </summary>
    Public Sub FILLDownloadbar(ByVal PERCENT As Integer)
        DownloadBar.Value = PERCENT
    End Sub

    Public BLOCK_SIZE As Integer = 512
    Public buffer(BLOCK_SIZE - 1) As Byte
    Public ASCII As Encoding = Encoding.ASCII
    Private Sub VersionChecker_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            fillremote()
            If checkinternet.IsConnectionAvailable Then
                ' The download goes to the working folder, where SaveVersion wrote this
                ' program's own version: that copy must go, or the download resumes onto it.
                If My.Computer.FileSystem.FileExists("version.xml") = True Then
                    My.Computer.FileSystem.DeleteFile("version.xml")
                End If
                DownloadBar.Minimum = 0
                DownloadBar.Maximum = 100
                ' The bar shows half until the first chunk reports real progress.
                DownloadBar.Value = 50


                ' The window stays open with its progress while the thread fetches the file; the
                ' thread closes it when the check is done or has failed.
                Dim thread As New Thread(AddressOf loadDB)
                thread.SetApartmentState(ApartmentState.STA)
                ' As a background thread, it does not keep the process alive if the application
                ' exits during the download.
                thread.IsBackground = True
                thread.Start()

            Else
                ' With no connection, the window shows this message and closes without contacting
                ' the server.
                MsgBox("برقراری ارتباط با سرور‌های وب‌سایت نمونه، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت نمونه فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.downloads.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار نمونه")
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("برقراری ارتباط با سرور‌های وب‌سایت نمونه، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت نمونه فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.downloads.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار نمونه")
            Me.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Reached through the dispatcher at the end of loadDB, so it runs on the UI thread; the window
    ''' closes once VersionReader returns.
    ''' </summary>
    Public Sub checknewforupdateBrariren()
        CheckVersion.VersionReader()
        Me.Close()
    End Sub

End Class
