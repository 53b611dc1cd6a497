' Main window startup and shutdown. Loaded calls LoadWindowContent, which runs the setup steps in
' order: settings, the book tables, tabs and panels, the parallel-translation boxes, a background
' thread that fills the compare text, the saved note and markup for the active tab, background
' downloads, and finally the fast-access book, chapter and verse boxes. BibleBookInfo has to come
' before the fast-access boxes are set, because those read NameBook_Fa. Worker threads reach
' window controls only through Dispatcher.Invoke. Closing saves the pin state of the search pane,
' which the next start reads back.
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Data
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Markup
Imports System.Threading
Imports System.Windows.Media
Imports System.Windows.Documents

Partial Public Class Main
    Inherits System.Windows.Window

#Region "Objects"

    Public tab() As Brariren.Pan
    ''' <summary>
    ''' Shared, so all Main instances see one array. LoadWindowContent focuses fd(numTabActive - 1),
    ''' so the array is zero-based while tab numbers start at 1.
    ''' </summary>
    Public Shared fd() As TabDoc
    Public fdr() As TabDocReader
    Public fdrRef() As RefTabDocReader
    Public num As Integer
    Public MainTabindex As Byte = 0

    Public Shared rPan() As Brariren.Pan
    Public Shared fdRef() As Brariren.RefDoc
    Public Shared txtNote As Brariren.NoteText = New NoteText
    
    Public VNumber As Byte
    Private strsrch(5) As String
    Private myThread As Thread
    Public myThreadDelegate As New ThreadStart(AddressOf Search)
    Private searchcount As Integer
    Private checkSubjectforsearch As Boolean
    Private fonts As Byte
    Public st As Integer
    Public en As Integer
    Public undoredo As Byte = 1
    Public maxundoredo As Byte = 0
    Public minundoredo As Byte = 0
    Private pathbackup As String
    Private pathRestore As String

#End Region

#Region "Main"

    Public Sub New()
        InitializeComponent()
    End Sub
    
    ''' <summary>
    ''' Fills the fast-access book list from booklist.dat. Because of On Error Resume Next, a
    ''' failing step is skipped rather than stopping the routine. If the file is missing, the list
    ''' stays empty and the second unlock, which locks it again, still runs.
    ''' </summary>
    Private Sub fillfastaccessbook()
        On Error Resume Next
        Dim cn As New ADODB.Connection
        Dim consrt As String
        Dim RsOrder As New ADODB.Recordset
        Dim strsql As String = String.Empty
        consrt = String.Empty

        ' unlock is called once before the file is opened and once after it is closed, so the
        ' number of calls has to stay even.
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
        consrt = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\" & "booklist.dat"


        cn.Open(consrt)
        ' Trim(";") is simply ";", so this selects every Info row whose BookSearch contains a
        ' semicolon. The query has no ORDER BY, so items are added in whatever order the provider
        ' returns.
        strsql = " SELECT *  FROM  Info" & " where (BookSearch  LIKE '%" & Trim(";") & "%' ) "


        Dim i As Integer

        ' A keyset cursor with optimistic locking reports a real
        ' RecordCount. A forward-only cursor reports -1, and the loop would then never run.
        RsOrder.Open(strsql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        With RsOrder

            For i = 1 To .RecordCount

                FastAccessBook.Items.Add(.Fields("BookName").Value)
                .MoveNext()

            Next i
        End With

        RsOrder.Close()

        cn.Close()
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")

    End Sub
    ''' <summary>
    ''' Overload that sets the book box instead of filling the list. It runs the same LIKE search
    ''' with str trimmed and wrapped in wildcards, then assigns each match's BookName in turn, so
    ''' the last row returned wins. With no rows, the box keeps its text. Nothing is returned.
    ''' </summary>
    Function fillfastaccessbook(ByVal str As String)
        On Error Resume Next
        Dim cn As New ADODB.Connection
        Dim consrt As String
        Dim RsOrder As New ADODB.Recordset
        Dim strsql As String = String.Empty
        consrt = String.Empty

        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
        consrt = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\" & "booklist.dat"


        cn.Open(consrt)
        strsql = " SELECT *  FROM  Info" & " where (BookSearch  LIKE ? ) "


        Dim i As Integer

        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandText = strsql
        ' The size counts the two added % signs: " Gen " becomes "%Gen%", which is 3 + 2 = 5
        ' characters. Passing the text as a parameter keeps quotes in str from changing the query.
        cmd.Parameters.Append(cmd.CreateParameter("BookSearch", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(Trim(str)) + 2, "%" & Trim(str) & "%"))

        RsOrder.Open(cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        With RsOrder

            For i = 1 To .RecordCount
                FastAccessBook.Text = .Fields("BookName").Value
                .MoveNext()

            Next i
        End With

        RsOrder.Close()

        cn.Close()
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
    End Function
    Public Sub LoadWindowContent()
        Try

            xmlReader()


            radRibbonBar1.HelpButtonVisibility = Visibility.Collapsed
            SaveVersion()
            ' Must precede the fast-access lines at the end of this method, which read
            ' NameBook_Fa.
            BibleBookInfo()

            fillfolderpath()

            AddBibleTabHeader()
            ADDcomentarytree()
            AddButtomTab()
            addrichtext()
            FillparallelBox()
            ' Entries are counted up to UBound - 1, as in FillparallelBox. An UBound of 12 gives
            ' 11 > 10, so tabs are stacked vertically; an UBound of 11 gives 10, so they stay
            ' horizontal.
            If UBound(CheckFolderandFile.biblefilename) - 1 > 10 Then
                MainRadGroupPanel.TabOrientation = System.Windows.Controls.Orientation.Vertical
            Else
                MainRadGroupPanel.TabOrientation = System.Windows.Controls.Orientation.Horizontal
            End If
            Dim NumberfosortParallel As Byte = SortArrayParallel()
            TextParallel.Blocks.Clear()
            TextParallel.FontSize = 18
            CreateParallelTableb(NumberfosortParallel)
            Dim numTabActive As Byte
            ' A result of 0 is mapped to 1 because fd is indexed with numTabActive - 1, and 0
            ' would give -1. A result of 3, for example, focuses fd(2).
            If TabDocReader.giveTab() = 0 Then
                numTabActive = 1
            Else
                numTabActive = TabDocReader.giveTab()
            End If
            txtNote.Text = LoadNote()


            LoadMarkup(CStr(numTabActive), Booknumber, Bookchapter)

            fd(numTabActive - 1).Focus()
            StartMessageDownload()
            TextParallel.Blocks.Clear()
            Addreferenceforfiesttime()

            ' A background STA thread lets the process exit without waiting for the download.
            Dim AboutusThreadingA As Thread
            AboutusThreadingA = New Thread(AddressOf downloadAboutus)
            AboutusThreadingA.SetApartmentState(ApartmentState.STA)
            AboutusThreadingA.IsBackground = True
            AboutusThreadingA.Start()

            fillfastaccessbook()

            FastAccessBook.Text = NameBook_Fa(Booknumber)
            FastAccessChapter.Text = Bookchapter
            FastAccessVerse.Text = Versenumber
            FastAccessChapter.Focus()
            SearchPan.IsPinned = xmlReaderbottom("SearchPan.xml")


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The file is downloaded under a temporary name and only then moved over Aboutus.rtf, so a
    ''' failed download leaves the old file in place. Any exception is swallowed.
    ''' </summary>
    Private Sub downloadAboutus()
        Try


            If My.Computer.Network.IsAvailable Then

                My.Computer.Network.DownloadFile("ftp://ftp.example/app/Aboutus.rtf", _
                                                  AppDomain.CurrentDomain.BaseDirectory & "Aboutus.rtf1", "USERNAME_PLACEHOLDER", "PASSWORD_PLACEHOLDER")


                If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory & "Aboutus.rtf1") Then
                    If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory & "Aboutus.rtf") Then
                        My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory & "Aboutus.rtf")
                    End If
                    My.Computer.FileSystem.RenameFile(AppDomain.CurrentDomain.BaseDirectory & "Aboutus.rtf1", "Aboutus.rtf")
                End If

            Else
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "   Main Window"


    Private Sub Main_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated


    End Sub

    ''' <summary>
    ''' Writes "True" or "False" to the same file that xmlReaderbottom reads at load to restore
    ''' IsPinned.
    ''' </summary>
    Private Sub Main_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try

            SaveversonExit()

            If (SearchPan.IsPinned) Then
                SaveandLoadBOTTOMTAB("SearchPan.xml", "True")
            Else
                SaveandLoadBOTTOMTAB("SearchPan.xml", "False")


            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

    Private Sub StartMessageDownload()
        If My.Computer.Network.IsAvailable Then
            Dim MessageThreading As Thread
            MessageThreading = New Thread(AddressOf DownloadMessage)
            MessageThreading.SetApartmentState(ApartmentState.STA)
            MessageThreading.IsBackground = True
            MessageThreading.Start()
        End If
    End Sub
    ''' <summary>
    ''' The old Message.msg is deleted before the download starts, so a failed download leaves no
    ''' file. Any exception is swallowed.
    ''' </summary>
    Public Sub DownloadMessage()

        Try
            If My.Computer.Network.IsAvailable Then
                If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory & "Message.msg") Then
                    My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory & "Message.msg")
                End If
                My.Computer.Network.DownloadFile("ftp://ftp.example/app/Message.msg", AppDomain.CurrentDomain.BaseDirectory & "Message.msg", "USERNAME_PLACEHOLDER", "PASSWORD_PLACEHOLDER")


                ' Runs on the window's thread because this method runs on a worker thread. The
                ' help button hidden at load therefore appears only after a successful download.
                Dispatcher.Invoke(New DelegateVisibleHelp(AddressOf showhelpbottun), New Object() {})


            Else
            End If
        Catch ex As Exception

        End Try

    End Sub


    Private Sub showhelpbottun()
        radRibbonBar1.HelpButtonVisibility = Visibility.Visible
    End Sub
    Private Sub radRibbonBar1_HelpRequested(ByVal sender As Object, ByVal e As Telerik.Windows.RadRoutedEventArgs) Handles radRibbonBar1.HelpRequested
        MessageReader()
    End Sub
    ''' <summary>
    ''' LoadWindowContent catches its own exceptions, so errors from it surface as a message box rather
    ''' than being skipped here.
    ''' </summary>
    Private Sub Main_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        On Error Resume Next

        LoadWindowContent()

    End Sub
    ''' <summary>
    ''' Boxes 2 to 5 get a blank entry at index 0; box 1 and Tarjome do not. Because of On Error
    ''' Resume Next, an out-of-range index is skipped and that box's text is left as it was.
    ''' </summary>
    Public Sub FillparallelBox()
        On Error Resume Next
        Parallel2.Items.Add(" ")
        Parallel3.Items.Add(" ")
        Parallel4.Items.Add(" ")
        Parallel5.Items.Add(" ")

        For i As Byte = LBound(CheckFolderandFile.biblefilename) To UBound(CheckFolderandFile.biblefilename) - 1
            Parallel1.Items.Add(CheckFolderandFile.biblefilename(i).TabName)
            Parallel2.Items.Add(CheckFolderandFile.biblefilename(i).TabName)
            Parallel3.Items.Add(CheckFolderandFile.biblefilename(i).TabName)
            Parallel4.Items.Add(CheckFolderandFile.biblefilename(i).TabName)
            Parallel5.Items.Add(CheckFolderandFile.biblefilename(i).TabName)

            Tarjome.Items.Add(CheckFolderandFile.biblefilename(i).TabName)
        Next
        ' Box 1 and Tarjome start on the first translation, box 2 on the second (index 2, after
        ' the blank) and box 3 on the third. Boxes 4 and 5 start on the blank entry.
        Parallel1.Text = Parallel1.Items(0).ToString
        Parallel2.Text = Parallel2.Items(2).ToString
        Parallel3.Text = Parallel3.Items(3).ToString
        Parallel4.Text = Parallel4.Items(0).ToString
        Parallel5.Text = Parallel5.Items(0).ToString
        Tarjome.Text = Tarjome.Items(0).ToString
    End Sub
End Class
