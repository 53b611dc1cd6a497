' Holds the ribbon handlers of the main window: most buttons open a child window owned by this
' window, and the print buttons print the document reader of the current tab. Several handlers
' share one tab rule: TabDocReader.giveTab returns a 1-based index, 0 is read as the first tab,
' and the index minus one selects from biblefilename, tab and fdr. Undo and redo state lives in
' the undoredo counter, which redo moves before recentloader maps it to one of fifteen recent
' buttons and reloads that entry and its note. Backup and restore copy the Brariren folder under
' the app base directory to or from a Backup subfolder, passing the chosen path through the
' pathbackup and pathRestore fields. The search handlers split the cleaned query into words in
' strsrch before Search runs.
Imports System.Media
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Xps
Imports System.Windows.Xps.Packaging
Imports System.IO
Imports System.Windows.Forms
Imports ADODB.ConnectionClass
Imports ADODB.RecordsetClass
Imports System.IO.Compression

Partial Public Class Main
    Inherits System.Windows.Window

    ''' <summary>
    ''' Moves the undo/redo position forward and reloads the recent entry it lands on. Loadrecent
    ''' runs first, so the recent buttons are refreshed before recentloader reads one of them.
    ''' Example with maxundoredo 5: from 3 the counter becomes 4 and both buttons are enabled; from
    ''' 4, since 4 + 1 is not below 5, it is set to 5 and redo is disabled. An exception from
    ''' recentloader is swallowed after the counter has already moved.
    ''' </summary>
    Private Sub redo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles redo.Click
        Try

            Loadrecent()
            If undoredo + 1 < maxundoredo Then
                undoredo += 1

                redo.IsEnabled = True
                undo.IsEnabled = True

            Else

                undoredo = maxundoredo
                redo.IsEnabled = False

            End If
            recentloader(undoredo)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Maps positions 1 to 15 to the recent button with the same number and loads the book
    ''' reference held in its Content. A value of 0 or above 15 matches no case, so no book loads.
    ''' </summary>
    Public Sub recentloader(recentnumber As Byte)

        Select Case recentnumber
            Case 1
                loadrecentbooks(recent1.Content)
            Case 2
                loadrecentbooks(recent2.Content)
            Case 3
                loadrecentbooks(recent3.Content)
            Case 4
                loadrecentbooks(recent4.Content)
            Case 5
                loadrecentbooks(recent5.Content)
            Case 6
                loadrecentbooks(recent6.Content)
            Case 7
                loadrecentbooks(recent7.Content)
            Case 8
                loadrecentbooks(recent8.Content)
            Case 9
                loadrecentbooks(recent9.Content)
            Case 10
                loadrecentbooks(recent10.Content)
            Case 11
                loadrecentbooks(recent11.Content)
            Case 12
                loadrecentbooks(recent12.Content)
            Case 13
                loadrecentbooks(recent13.Content)
            Case 14
                loadrecentbooks(recent14.Content)
            Case 15
                loadrecentbooks(recent15.Content)

        End Select
        ' Runs for every value, including those that match no case, so the note box is always
        ' refilled from Note.LoadNote.
        txtNote.Text = Note.LoadNote()

    End Sub

    ''' <summary>
    ''' Calls Loadrecent each time the ribbon gains focus, the same call redo makes before it reads
    ''' the recent buttons.
    ''' </summary>
    Private Sub radRibbonBar1_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles radRibbonBar1.GotFocus
        Loadrecent()

    End Sub

    Sub titlebar()

    End Sub

    ''' <summary>
    ''' Opens a non-modal message window with no owner set, unlike most of the other windows opened
    ''' here.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        Dim mess As New MessageWindow
        mess.Show()

    End Sub

    ''' <summary>
    ''' Shows the description stored as TabToolTip for the translation in the current tab. For
    ''' example, tab 3 reads biblefilename(2) and tab(2). Only the caption differs between branches:
    ''' the two translations named in the checks, and any entry whose lan is "r", put the tab header
    ''' after the fixed caption text. An lan "r" entry also gets right alignment with right-to-left
    ''' reading. Every other translation puts the header before the caption.
    ''' </summary>
    Private Sub BibleInfoButton_Click(sender As Object, e As RoutedEventArgs) Handles BibleInfoButton.Click
        '' اطلاعات مربوط به هر ترجمه
        Try

            Dim tabindex As Byte = 0
            Dim translationName As String

            tabindex = TabDocReader.giveTab()

            ' A result of 0 falls back to tab 1, so the index minus one is never negative.
            If tabindex = 0 Then
                tabindex = 1
            Else
            End If

            translationName = CheckFolderandFile.biblefilename(tabindex - 1).TabName

            If translationName = "هزاره‌نو" Then

                MsgBox(CheckFolderandFile.biblefilename(tabindex - 1).TabToolTip, MsgBoxStyle.Information, " اطلاعت مربوط به ترجمه " + tab(tabindex - 1).Header)

            ElseIf translationName = "قدیم" Then

                MsgBox(CheckFolderandFile.biblefilename(tabindex - 1).TabToolTip, MsgBoxStyle.Information, " اطلاعت مربوط به ترجمه " + tab(tabindex - 1).Header)

            ElseIf CheckFolderandFile.biblefilename(tabindex - 1).lan = "r" Then
                MsgBox(CheckFolderandFile.biblefilename(tabindex - 1).TabToolTip, MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, " اطلاعت مربوط به ترجمه " + tab(tabindex - 1).Header)

            Else
                MsgBox(CheckFolderandFile.biblefilename(tabindex - 1).TabToolTip, MsgBoxStyle.Information, tab(tabindex - 1).Header + " اطلاعت مربوط به ترجمه ")
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Opens two fixed web addresses with the default handler; if the first Process.Start throws,
    ''' the second is never tried and the error is swallowed.
    ''' </summary>
    Private Sub HomePageButton_Click(sender As Object, e As RoutedEventArgs) Handles HomePageButton.Click
        Try

            Process.Start("http://www.scripturesoft.example")
            Process.Start("http://www.scripturehub.example")

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Opens the support chat page inside a supportcenter window when a network is reported;
    ''' otherwise it shows a right-to-left message about the connection. IsAvailable only reports
    ''' that a network interface is up, not that the server can be reached.
    ''' </summary>
    Private Sub LiveSupportButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles LiveSupportButton.Click
        Try

            If My.Computer.Network.IsAvailable Then
                Dim supportcenter As New supportcenter()
                supportcenter.Title = "گفتگوی آنلاین"
                supportcenter.Browser.Source = New Uri("http://www.scripturehub.example/livechat/chat.php")
                supportcenter.Show()
            Else
                MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.scripturehub.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reports whether a request to a fixed public address gets a response: GetResponse succeeding
    ''' returns True, while any exception, including an HTTP error status or a timeout, returns
    ''' False.
    ''' </summary>
    Function HasInternetConnection() As Boolean
        Dim url = New System.Uri("http://www.google.com")
        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(url)

        Try
            Dim response As System.Net.WebResponse = request.GetResponse()
            response.Close()
            request = Nothing
            response.Close()
            request = Nothing
            Return True
        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same flow as the live-support handler, but the supportcenter window loads a social site's
    ''' home page.
    ''' </summary>
    Private Sub postinfacebook_Click(sender As Object, e As RoutedEventArgs) Handles postinfacebook.Click
        Try

            If My.Computer.Network.IsAvailable Then
                Dim supportcenter As New supportcenter()
                supportcenter.Title = "فیس بوک"
                supportcenter.Browser.Source = New Uri("http://www.facebook.com")
                supportcenter.Show()
            Else
                MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.scripturehub.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the map window owned by this window, so it stays above this window and closes with it.
    ''' </summary>
    Private Sub BibleMap_Click(sender As Object, e As RoutedEventArgs) Handles BibleMap.Click

        Try
            Dim map As New Map()
            map.Owner = Me
            map.Show()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the map download window, owned by this window like the windows below.
    ''' </summary>
    Private Sub Downloadmap_Click(sender As Object, e As RoutedEventArgs) Handles Downloadmap.Click
        Try
            Dim updatecenter As New MapUpdateCenter()
            updatecenter.Owner = Me
            updatecenter.Show()

        Catch ex As Exception

        End Try

    End Sub



    ''' <summary>
    ''' Opens the commentary update window.
    ''' </summary>
    Private Sub RadRibbonButton11_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton11.Click
        Try
            Dim updatecenter As New CommentaryUpdateCenter()
            updatecenter.Owner = Me
            updatecenter.Show()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Opens the Bible update window.
    ''' </summary>
    Private Sub RadRibbonButton12_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton12.Click
        Try
            Dim updatecenter As New BibleUpdateCenter()
            updatecenter.Owner = Me
            updatecenter.Show()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Opens the VersionChecker window.
    ''' </summary>
    Private Sub RadRibbonButton13_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton13.Click
        Try
            Dim updatecenter As New VersionChecker()
            updatecenter.Owner = Me
            updatecenter.Show()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Prints the document reader of the current tab under the shared tab rule; any error, such as
    ''' a missing reader at that index, is swallowed.
    ''' </summary>
    Private Sub PrintIcononTop_Click(sender As Object, e As RoutedEventArgs) Handles PrintIcononTop.Click
        Try

            Dim tabindex As Byte = 0

            tabindex = TabDocReader.giveTab()

            If tabindex = 0 Then
                tabindex = 1
            Else
            End If

            fdr(tabindex - 1).Print()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same print path as the top icon, reached from the ribbon's Print button.
    ''' </summary>
    Private Sub Print_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Print.Click
        Try

            Dim tabindex As Byte = 0
            tabindex = TabDocReader.giveTab()

            If tabindex = 0 Then
                tabindex = 1
            Else
            End If

            fdr(tabindex - 1).Print()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Asks for a target folder and copies the app's Brariren folder into a Backup subfolder there.
    ''' The path goes through the pathbackup field because Backupcopyfolder takes no arguments.
    ''' Dispatcher.Invoke called from this UI handler runs on the same thread, so the window stays
    ''' blocked until the copy finishes.
    ''' </summary>
    Private Sub Backup_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Backup.Click
        Dim fbd As New FolderBrowserDialog
        fbd.Description = "لطفا مسیر مورد نظر برای پشتیبان‌گیری از فایل‌های نرم‌افزار را انتخاب کنید"
        Dim result As System.Windows.Forms.DialogResult = fbd.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then
            pathbackup = fbd.SelectedPath
            Me.Dispatcher.Invoke(New BackupDel(AddressOf Backupcopyfolder))
        End If
    End Sub

    Private Sub Backupcopyfolder()
        ' CreateDirectory does nothing when the folder already exists, and CopyDirectory with
        ' overwrite True replaces files with the same name, so repeated backups to one folder
        ' refresh it in place.
        My.Computer.FileSystem.CreateDirectory(pathbackup & "\" & "Backup")
        My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory + "Brariren", pathbackup & "\" & "Backup", True)
        MsgBox(" پشتیبان‌گیری از فایل‌ها بپایان رسید", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")

    End Sub
    ''' <summary>
    ''' Asks for the folder chosen at backup time and passes it to Restorecopyfolder through
    ''' pathRestore, in the same way as Backup_Click.
    ''' </summary>
    Private Sub Restore_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Restore.Click
        Dim fbd As New FolderBrowserDialog
        fbd.Description = "لطفا مسیری را که برای پشتیبان‌گیری انتخاب کرده‌اید را، انتخاب کنید"
        Dim result As System.Windows.Forms.DialogResult = fbd.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK Then
            pathRestore = fbd.SelectedPath
            Me.Dispatcher.Invoke(New RestoreDel(AddressOf Restorecopyfolder))
        End If

    End Sub
    ''' <summary>
    ''' Restore expects a "Backup" subfolder inside the chosen folder, so pick the folder chosen
    ''' when backing up, not the Backup folder itself; another folder gets a message and restores
    ''' nothing. Files already in the app's Brariren folder are overwritten, and files found only
    ''' there are kept.
    ''' </summary>
    Private Sub Restorecopyfolder()
        If Not My.Computer.FileSystem.DirectoryExists(AppDomain.CurrentDomain.BaseDirectory + "Brariren") = True Then
            My.Computer.FileSystem.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory + "Brariren")
        End If

        Try
            ' Copies the contents of the Backup subfolder, not the folder itself. If that folder
            ' is missing the copy throws, and the message shows the exception text.
            My.Computer.FileSystem.CopyDirectory(pathRestore & "\" & "Backup", AppDomain.CurrentDomain.BaseDirectory + "Brariren", True)
            MsgBox(" بازگرداندن فایل‌ها بپایان رسید", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "Brariren")
        End Try
    End Sub

    ''' <summary>
    ''' Limits what leaves the commentary box through the clipboard. When the box loses focus,
    ''' clipboard text of up to 1000 characters is written back unchanged. Longer text is cut to its
    ''' first 1000 characters, followed by a separator and a notice; for example, 1500 copied
    ''' characters become 1000 plus the notice. It acts on whatever text the clipboard holds at that
    ''' moment, whatever its source.
    ''' </summary>
    Private Sub Comentarytext_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Comentarytext.LostFocus
        Try

            Dim CPContent As String = System.Windows.Clipboard.GetText()

            If CPContent.Length <= 1000 Then
                System.Windows.Clipboard.SetText(CPContent)
            Else
                System.Windows.Clipboard.SetText(Leftstr(CPContent, 1000) & vbCr & vbCr & "-----" & vbCr & "نرم‌افزار مژده - شما اجازه کپی بیش از 1000 کارکتر از متن کتاب‌های تفسیر و راهنما را ندارید.")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the first length characters of text, or an empty string when Substring throws. That
    ''' happens for a length above the text's length, a negative length or a null text; for example,
    ''' Leftstr("abc", 5) returns "".
    ''' </summary>
    Shared Function Leftstr(ByVal [text] As String, ByVal [length] As Integer) As String
        Dim val As String = ""
        Try
            val = [text].Substring(0, [length])
        Catch
        End Try
        Return val
    End Function

    ''' <summary>
    ''' Opens the note export window.
    ''' </summary>
    Private Sub ExportNoteButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ExportNoteButton.Click
        Try

            Dim exportnooowindow As New ExportNote
            exportnooowindow.Owner = Me
            exportnooowindow.Show()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Saves the note box text when the editor loses focus, or deletes the note when the box is
    ''' empty, so clearing the text removes the stored note.
    ''' </summary>
    Private Sub EditorPan_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles EditorPan.LostFocus
        ' Work with notes
        If Not txtNote.Text = "" Then

            Note.SaveNote(txtNote.Text)
        Else
            Note.deletenote()
        End If

    End Sub
    ''' <summary>
    ''' Opens the note import window.
    ''' </summary>
    Private Sub ImportNotefromEXPfile_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ImportNotefromEXPfile.Click
        Try

            Dim importnote As New ImportNote()
            importnote.Owner = Me
            importnote.Show()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the VisibilityofBible window.
    ''' </summary>
    Private Sub ManageBible_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ManageBible.Click
        Try

            Dim visibiilityofbibleShow As New VisibilityofBible()
            visibiilityofbibleShow.Owner = Me
            visibiilityofbibleShow.Show()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the NoteList window.
    ''' </summary>
    Private Sub ListNote_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ListNote.Click
        Try

            Dim managenote As New NoteList()
            managenote.Owner = Me
            managenote.Show()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Has no Handles clause, so it runs only when it is attached as an event handler by other
    ''' means, such as XAML.
    ''' </summary>
    Private Sub AboutusButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            Dim aboutus As New AboutUs()
            aboutus.Owner = Me
            aboutus.Show()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Marks the mouse event as handled, so it stops routing to later handlers.
    ''' </summary>
    Private Sub DisableContextMenu(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
    End Sub
    Private Sub RadColorPicker_SelectedColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub RadColorPicker_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)

    End Sub

    Private Sub RadColorPicker_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Prints the parallel-view reader, which is separate from the per-tab readers in fdr.
    ''' </summary>
    Private Sub PrintParallel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles PrintParallel.Click
        Try

            fdrParallel.Print()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the book introduction window.
    ''' </summary>
    Private Sub BookIntroduction_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BookIntroduction.Click

        Try

            Dim IntroductionBook As New BookIntrudoctionWindow()
            IntroductionBook.Owner = Me
            IntroductionBook.Show()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Imports a .bem translation file. The file is copied into the first folder listed in
    ''' CheckFolderandFile.folderpath under the app's brariren folder, then test-opened as a Jet
    ''' database to confirm it is one. EncryptFile.unlock runs before the open and again after the
    ''' close. On any failure the copy is unlocked and deleted, so a bad file does not stay behind.
    ''' A successful import asks for a restart before the change takes effect.
    ''' </summary>
    Private Sub ImportBiblefile_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ImportBiblefile.Click
        Try

            Dim fileselectImport As New OpenFileDialog()
            With fileselectImport
                .Filter = "Brariren Bible files (*.bem)|*.bem" & "|All files (*.*)|*.*"
                .FilterIndex = 1
                .Title = "Open File Dialog"
            End With

            If fileselectImport.ShowDialog() = System.Windows.Forms.DialogResult.OK Then


                Dim filecopt As String

                filecopt = AppDomain.CurrentDomain.BaseDirectory + "brariren\" + CheckFolderandFile.folderpath(0) + "\" & fileselectImport.SafeFileName

                Try
                    ' Overwrite is True, so importing a file with an existing name replaces the
                    ' copy already there.
                    My.Computer.FileSystem.CopyFile(fileselectImport.FileName, filecopt, True)

                    '' for test of decrypt
                    Dim connection As New ADODB.ConnectionClass
                    Dim rs As New ADODB.RecordsetClass

                    Dim promption As String = String.Empty
                    Dim constr As String = String.Empty

                    EncryptFile.unlock(filecopt)
                    constr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" + filecopt
                    ' Opening the connection is the test: a file that Jet cannot open throws and
                    ' reaches the cleanup in the Catch below.
                    connection.Open(constr)
                    connection.Close()

                    EncryptFile.unlock(filecopt)
                    MsgBox("فایل مورد نظر با موفقیت به برنامه اضافه شد. جهت انجام تغییرات مجددا وارد نرم‌افزار شوید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")

                Catch ex As Exception
                    EncryptFile.unlock(filecopt)
                    My.Computer.FileSystem.DeleteFile(filecopt)
                    MsgBox("فایلی که انتخاب کرده‌اید، فایل کتاب مقدس نمی‌باشد. لطفا فایل مناسب انتخاب کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")

                End Try


            End If
            ' Disposes the dialog after either branch. The outer Catch handles errors from the
            ' dialog itself or from the cleanup inside the inner Catch.
            fileselectImport.Dispose()
            fileselectImport = Nothing
        Catch ex As Exception

            MsgBox("فایلی که انتخاب کرده‌اید مناسب نیست", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
        End Try

    End Sub
    ''' <summary>
    ''' Runs a search from the query box. An empty box shows a prompt and takes focus again.
    ''' Otherwise old results are cleared, and the text passed through PersianChar.removestr is
    ''' split on single spaces into strsrch, which Search reads. Example: "a b" becomes {"a", "b"},
    ''' while two spaces in a row leave an empty word between them.
    ''' </summary>
    Private Sub Searchbtm_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Searchbtm.Click
        If SearchTXT.Text = "" Then
            MsgBox("لطفا ابتدا عبارت مورد نظر برای جستجو را تایپ کنید", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            SearchTXT.Focus()
        Else
            ReDim strsrch(0)
            SearchResults.Blocks.Clear()
            strsrch = Split(PersianChar.removestr(SearchTXT.Text), " ")
            Search()
            SearchResults.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Same steps as Searchbtm_Click, run when Enter is released in the query box.
    ''' </summary>
    Private Sub SearchTXT_PreviewKeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles SearchTXT.PreviewKeyUp
        If e.Key = System.Windows.Input.Key.Enter Then
            If SearchTXT.Text = "" Then
                MsgBox("لطفا ابتدا عبارت مورد نظر برای جستجو را تایپ کنید", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
                SearchTXT.Focus()
            Else
                ReDim strsrch(0)
                SearchResults.Blocks.Clear()
                strsrch = Split(PersianChar.removestr(SearchTXT.Text), " ")
                Search()
                SearchResults.Focus()

            End If
        End If
    End Sub

    ''' <summary>
    ''' On Error Resume Next makes any failure move on to the next line, so if creating the
    ''' parallelverse window fails, the later lines still run and fail silently.
    ''' </summary>
    Private Sub BookmarkVerse_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BookmarkVerse.Click
        On Error Resume Next

        Dim BookmarkWindow As New parallelverse()
        BookmarkWindow.Owner = Me
        BookmarkWindow.Show()
    End Sub

    Private Sub ParallelCompare_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ParallelCompare.GotFocus
        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Passes the typed book text to fillfastaccessbook when the box loses focus.
    ''' </summary>
    Private Sub FastAccessBook_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FastAccessBook.LostFocus
        fillfastaccessbook(FastAccessBook.Text)
    End Sub
    ''' <summary>
    ''' Selects the whole verse number on focus, so typing replaces it.
    ''' </summary>
    Private Sub FastAccessVerse_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FastAccessVerse.GotFocus
        FastAccessVerse.SelectAll()
    End Sub
    ''' <summary>
    ''' Selects the whole chapter number on focus, so typing replaces it.
    ''' </summary>
    Private Sub FastAccessChapter_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FastAccessChapter.GotFocus
        FastAccessChapter.SelectAll()
    End Sub

End Class
