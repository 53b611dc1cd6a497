' Lets the user move Bible translations between a visible list and a hidden list by renaming their
' database files between the ".bem" and ".bemx" extensions. On load, both lists are filled by
' reading the Name column of each matching file's info table. Each move updates both list boxes,
' refreshes the shared file lists in CheckFolderandFile and sets a flag. When the window closes
' with that flag set, the whole application shuts down.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls

Public Class VisibilityofBible
    ''' <summary>
    ''' Set by either move handler after a successful rename, and read only when the window closes.
    ''' </summary>
    Public change As Boolean = False

    Private Sub btnShowBible_click(sender As Object, e As RoutedEventArgs) Handles btnShowBible.Click

        Try
            Dim fileName As String = ""

            Dim translationName As String = HiddenBible.SelectedValue.ToString()
            Dim i As Integer = HiddenBible.SelectedIndex

            ' Finds the hidden file whose TabName matches the selected list text; if nothing
            ' matches, fileName stays empty and the rename below fails.
            For j = LBound(CheckFolderandFile.biblefilenameVisibility) To UBound(CheckFolderandFile.biblefilenameVisibility) - 1

                If CheckFolderandFile.biblefilenameVisibility(j).TabName = HiddenBible.SelectedItem.ToString() Then
                    fileName = CheckFolderandFile.biblefilenameVisibility(j).FileName
                End If
            Next
            Dim nameParts() As String
            nameParts = Split(fileName, ".")
            ' Keeps only the text before the first dot, so "NT.bemx" becomes "NT.bem".
            My.Computer.FileSystem.RenameFile(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\" & fileName, nameParts(0) & ".bem")
            ShowBible.Items.Add(translationName)
            HiddenBible.Items.RemoveAt(HiddenBible.Items.IndexOf(HiddenBible.SelectedItem))
            CheckFolderandFile.fillSoftwarefile(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0), ".bem", 4)
            change = True

        Catch ex As Exception
        End Try

    End Sub
    Private Sub btnHiddenBible_Click(sender As Object, e As RoutedEventArgs) Handles btnHiddenBible.Click
        Try


        Dim fileName As String = ""
        Dim translationName As String = ShowBible.SelectedValue.ToString()
        Dim i As Byte = ShowBible.SelectedIndex
        ' The translation with this name can never be hidden; a right-to-left message is shown
        ' instead.
        If translationName = "قدیم" Then

            MsgBox("شما نمی‌توانید این ترجمه را غیر فعال کنید", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            Exit Sub
        End If
        For j = LBound(CheckFolderandFile.biblefilename) To UBound(CheckFolderandFile.biblefilename) - 1

            If CheckFolderandFile.biblefilename(j).TabName = ShowBible.SelectedItem.ToString() Then
                fileName = CheckFolderandFile.biblefilename(j).FileName
            End If
        Next

            ' Appends "x" to the file name, so "NT.bem" becomes "NT.bemx" and is listed as hidden
            ' on the next load.
            My.Computer.FileSystem.RenameFile(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\" & fileName, fileName & "x")
            HiddenBible.Items.Add(translationName)
        ShowBible.Items.RemoveAt(ShowBible.Items.IndexOf(ShowBible.SelectedItem))
        CheckFolderandFile.fillSoftwarefileVisibility(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0), ".bemx", 5)
        change = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' End stops the whole process rather than just this window, so the program must be restarted
    ''' to see the new visible and hidden sets.
    ''' </summary>
    Private Sub VisibilityofBible_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If change = True Then
            MsgBox("جهت انجام تغییرات، نرم‌افزار مژده بسته می‌شود.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")
            End
        End If
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


        fillListbox(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\", 4, ".bem", ShowBible)

        fillListbox(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\", 5, ".bemx", HiddenBible)

    End Sub
    ''' <summary>
    ''' lenght must equal the extension's length so that Right compares the whole suffix.
    ''' </summary>
    Private Sub fillListbox(ByVal strPath As String, ByVal lenght As Byte, ByVal extension As String, ByVal List As ListBox)

        List.Items.Clear()
        Dim di As New IO.DirectoryInfo(strPath)
        Dim fi As IO.FileInfo() = di.GetFiles()
        Dim sqlconn As New ADODB.Connection
        Dim sqlconnstring As String
        Dim fl As IO.FileInfo
        Dim sqlRS As New ADODB.Recordset
        Dim sqlstring As String = String.Empty
        sqlconnstring = String.Empty
        For Each fl In fi
            ' With length 4 and ".bem", a file "NT.bemx" ends in "bemx" and is skipped, which
            ' keeps the two lists apart.
            If Right(fl.ToString, lenght) = extension Then

                ' Called with the same path both before opening the database and after closing it.
                EncryptFile.unlock(strPath & fl.ToString)


                sqlconnstring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & strPath & fl.ToString

                sqlconn.Open(sqlconnstring)
                sqlstring = "SELECT * FROM info"
                With sqlRS

                    .Open(sqlstring, sqlconn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                ' RecordCount is used as the loop bound, with one Name added per row of the info
                ' table.
                For i = 1 To sqlRS.RecordCount
                    List.Items.Add(sqlRS.Fields("Name").Value)

                    sqlRS.MoveNext()
                Next

                sqlRS.Close()
                sqlconn.Close()
                EncryptFile.unlock(strPath & fl.ToString)


            End If

        Next


    End Sub

End Class
