' Handles the quick-jump boxes for book, chapter and verse, and two other window controls. Enter
' in the book box fills the book and resets chapter and verse to 1, and Enter in the chapter box
' moves focus to the verse box. Enter in the verse box looks the verse up in the current tab's
' database file through ADODB. Only when a row matches does it update the shared
' BibleChapterandVerseInfo state and reload that tab's document. The file also opens the
' parallel-verse window and sets the Az and Ta range boxes from the limitbible choice.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Windows.Resources
Imports System.Drawing.Printing
Imports System.Printing
Imports ADODB
Imports System.Media
Imports System.Configuration.Install
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Documents.FormatProviders.Rtf
Imports Telerik.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Markup
Imports Telerik.Windows
Imports Telerik.Windows.Controls.Navigation

Partial Public Class Main
    Inherits System.Windows.Window


    ''' <summary>
    ''' Runs only on Enter, and does the lookup for the book, chapter and verse typed into the three
    ''' boxes.
    ''' </summary>
    Private Sub FastAccessVerse_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles FastAccessVerse.KeyUp
        If e.Key = Key.Enter Then
            ' An empty verse box does no lookup and keeps focus on the verse box.
            If FastAccessVerse.Text = "" Then
                FastAccessVerse.Focus()
                Exit Sub
            End If
            ' Declared outside the Try so the Catch can close the connection if it is still open.
            Dim biblecon As New ADODB.Connection
            ' True only between the two unlock calls, so the Catch locks the file again only when
            ' it was left open.
            Dim unlocked As Boolean = False
            Try

                Dim bibleconstring As String
                Dim biblers As New ADODB.Recordset
                Dim bibleselectsyntax As String = String.Empty
                Dim booknumber As Byte

                Dim tabNumber As Byte = TabDocReader.giveTab

                ' A tab index of 0 is treated as 1, because the file list and fd are indexed with
                ' tabNumber - 1.
                If tabNumber = 0 Then tabNumber = 1
                EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory + "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(tabNumber - 1).FileName)
                unlocked = True
                bibleconstring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & System.AppDomain.CurrentDomain.BaseDirectory + "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(tabNumber - 1).FileName
                biblecon.Open(bibleconstring)

                Dim booknametemp As String = Trim(FastAccessBook.Text)
                ' A book number of 0 from the lookup is treated as book 1.
                booknumber = BibleChapterandVerseInfo.selectbooknumber_FA(booknametemp)
                If booknumber = 0 Then booknumber = 1
                ' Integer.Parse throws on a non-numeric chapter or verse, and the Catch handles
                ' it. For example, book 1, chapter 3 and verse 16 give "Book = 1 ... Chapter = 3
                ' ... Verse = 16".
                bibleselectsyntax = " SELECT *  FROM  Bible where ( Book = " & booknumber & ") and  ( Chapter = " & Integer.Parse(Trim(FastAccessChapter.Text)) & ")  and  ( Verse = " & Integer.Parse(Trim(FastAccessVerse.Text)) & ")  "
                biblers.Open(bibleselectsyntax, biblecon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                Dim matchCount As Byte
                ' matchCount stays 0 when the query returns no rows, so nothing after the close is
                ' applied.
                If biblers.RecordCount <> 0 Then matchCount = biblers.RecordCount
                biblers.Close()
                biblecon.Close()

                ' Unlock is called here, or in the Catch when the lookup throws before this line,
                ' so the file gets its second call once.
                EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory + "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(tabNumber - 1).FileName)
                unlocked = False
                ' Shared state is set before AddVerse and LoadMarkup, because LoadMarkup is passed
                ' the stored book and chapter.
                If Not matchCount = 0 Then
                    BibleChapterandVerseInfo.Booknumber = booknumber
                    BibleChapterandVerseInfo.Bookchapter = FastAccessChapter.Text
                    BibleChapterandVerseInfo.Versenumber = FastAccessVerse.Text
                    AddVerse(fd(tabNumber - 1))
                    LoadMarkup(tabNumber, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter)

                    ' Sets the first block of the tab's document to right-to-left.
                    fd(tabNumber - 1).Blocks.FirstBlock.FlowDirection = System.Windows.FlowDirection.RightToLeft
                    fd(tabNumber - 1).Focus()
                    Global.Brariren.RecentBook.SaveRecent()
                    Addreferenceforfiesttime()
                End If
            Catch ex As Exception
                If biblecon.State = ADODB.ObjectStateEnum.adStateOpen Then biblecon.Close()
                ' Recomputes the tab the same way as the Try, because the Try's variable is out of
                ' scope here.
                Dim tabNumber As Byte = TabDocReader.giveTab
                If tabNumber = 0 Then tabNumber = 1
                If unlocked Then EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory + "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(tabNumber - 1).FileName)
            End Try
            ' Runs after both success and failure, so focus returns to the chapter box either way.
            FastAccessChapter.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Resets chapter and verse to 1 after filling the book, so a new book starts at its first
    ''' verse.
    ''' </summary>
    Private Sub FastAccessBook_PreviewKeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles FastAccessBook.PreviewKeyUp
        If e.Key = Key.Enter Then
            fillfastaccessbook(FastAccessBook.Text)
            FastAccessChapter.Text = CStr(1)
            FastAccessVerse.Text = CStr(1)
            FastAccessChapter.Focus()
        End If
    End Sub
    Private Sub FastAccessChapter_PreviewKeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles FastAccessChapter.PreviewKeyUp
        If e.Key = Key.Enter Then
            FastAccessVerse.Focus()
        End If
    End Sub


    Private Sub ShowParallelVerse_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ShowParallelVerse.Click
        ' Any error while creating or showing the window is ignored, so a click that fails does
        ' nothing.
        On Error Resume Next
        Dim parallelVerseWindow As New parallelverse
        parallelVerseWindow.Owner = Me
        parallelVerseWindow.Show()

    End Sub


    ''' <summary>
    ''' Index 0 sets the range to items 0 through 65, index 1 to items 0 through 38, and index 2 to
    ''' items 39 through 65. Any other index leaves Az and Ta as they are.
    ''' </summary>
    Private Sub limitbible_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles limitbible.SelectionChanged


        If limitbible.SelectedIndex = 0 Then
            Az.Text = Az.Items(0).ToString
            Ta.Text = Ta.Items(65).ToString
        End If

        If limitbible.SelectedIndex = 1 Then

            Az.Text = Az.Items(0).ToString
            Ta.Text = Ta.Items(38).ToString
        End If

        If limitbible.SelectedIndex = 2 Then
            Az.Text = Az.Items(39).ToString
            Ta.Text = Ta.Items(65).ToString
        End If

    End Sub

End Class
