' Builds the window's list of recent locations and handles the actions around it: copying text to
' the clipboard and jumping back to a stored book, chapter and verse. Loadrecent reads the 13
' newest rows of the recent table, or fewer if the table is shorter, from markup.dat under the
' folder named by folderpath(1). It writes each row into a numbered recent button as "name -
' chapter : verse". A click on recentN passes that label to loadrecentbooks, which parses it back
' into BibleChapterandVerseInfo and redraws the active tab; undoredo is then set to N for slots 1
' to 14. undo_Click reloads the list first, so minundoredo and maxundoredo match the table before
' undoredo is stepped down.
Imports System.IO
Imports System.Windows.Controls.Primitives
Imports System.Windows.Interop
Imports Telerik.Windows.Controls
Imports System.Windows
Imports System.Configuration.Install
Imports ADODB
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports Telerik.Windows.Controls.Navigation
Imports System.Linq
Imports System.Windows.Documents
Partial Public Class Main
    Inherits System.Windows.Window

#Region "load recent"

    ''' <summary>
    ''' Refreshes the recent buttons and the bounds minundoredo and maxundoredo from the database.
    ''' Any error is swallowed, and the buttons stay as far as the method got before the failure.
    ''' </summary>
    Sub Loadrecent()
        Try
            Dim cn As ADODB.Connection
            cn = New ADODB.Connection
            Dim rs As ADODB.Recordset
            rs = New ADODB.Recordset
            Dim sSQL As String
            sSQL = String.Empty
            Dim sConnectionString As String = String.Empty
            ' markup.dat is passed to unlock before the connection opens, again after it closes
            ' and in the Catch as well, so both the normal and the error exit call unlock on the
            ' file.
            unlock((AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(1) + "\markup.dat")) ' load markup database
            ' The markup database is opened through the Jet 4.0 OLE DB provider even though its
            ' extension is .dat. The path is built from the application base directory, so it
            ' moves with the install.
            sConnectionString = String.Concat("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=", AppDomain.CurrentDomain.BaseDirectory, "brariren\", folderpath(1), "\markup.dat")

            cn.Open(sConnectionString)
            ' Rows come newest first by ID and are capped at 13, so row 1 lands on recent1 and
            ' this query never fills more than recent13.
            sSQL = " SELECT Top 13 " & "* FROM recent ORDER BY ID DESC "
            ' A keyset cursor counts its rows. A forward-only cursor would report RecordCount as
            ' -1, and the bounds and the loop below depend on the real count.
            rs.Open(sSQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            ' Every button is hidden and disabled first, so entries from a longer earlier list do
            ' not linger when the table now holds fewer rows.
            recent1.IsEnabled = False
            recent1.Visibility = Visibility.Hidden
            recent2.IsEnabled = False
            recent2.Visibility = Visibility.Hidden
            recent3.IsEnabled = False
            recent3.Visibility = Visibility.Hidden
            recent4.IsEnabled = False
            recent4.Visibility = Visibility.Hidden
            recent5.IsEnabled = False
            recent5.Visibility = Visibility.Hidden
            recent6.IsEnabled = False
            recent6.Visibility = Visibility.Hidden
            recent7.IsEnabled = False
            recent7.Visibility = Visibility.Hidden
            recent8.IsEnabled = False
            recent8.Visibility = Visibility.Hidden
            recent9.IsEnabled = False
            recent9.Visibility = Visibility.Hidden
            recent10.IsEnabled = False
            recent10.Visibility = Visibility.Hidden
            recent11.IsEnabled = False
            recent11.Visibility = Visibility.Hidden
            recent12.IsEnabled = False
            recent12.Visibility = Visibility.Hidden
            recent13.IsEnabled = False
            recent13.Visibility = Visibility.Hidden
            recent14.IsEnabled = False
            recent14.Visibility = Visibility.Hidden
            recent15.IsEnabled = False
            recent15.Visibility = Visibility.Hidden
            ' An empty table gives 0 for both bounds. Otherwise the bounds are 1 and the row
            ' count; for example, 5 rows give 1 and 5.
            If rs.RecordCount = 0 Then
                minundoredo = 0
                maxundoredo = 0
            Else
                minundoredo = 1
                maxundoredo = rs.RecordCount
            End If
            Dim i As Integer
            ' The loop runs once per row and moves the cursor forward at the end of each pass.
            ' With 0 rows it does not run at all.
            For i = 1 To rs.RecordCount
                Select Case i
                    Case 1
                        recent1.IsEnabled = True
                        recent1.Visibility = Visibility.Visible
                        ' Str puts a leading space before positive numbers, and Trim strips it. A
                        ' DBNull verse comes out as "Null", which loadrecentbooks maps to verse 1.
                        ' For book name N, chapter 3 and verse 16, the label is "N - 3 : 16".
                        recent1.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 2
                        recent2.IsEnabled = True
                        recent2.Visibility = Visibility.Visible
                        recent2.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 3
                        recent3.IsEnabled = True
                        recent3.Visibility = Visibility.Visible
                        recent3.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 4
                        recent4.IsEnabled = True
                        recent4.Visibility = Visibility.Visible
                        recent4.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 5
                        recent5.IsEnabled = True
                        recent5.Visibility = Visibility.Visible
                        recent5.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 6
                        recent6.IsEnabled = True
                        recent6.Visibility = Visibility.Visible
                        recent6.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 7
                        recent7.IsEnabled = True
                        recent7.Visibility = Visibility.Visible
                        recent7.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 8
                        recent8.IsEnabled = True
                        recent8.Visibility = Visibility.Visible
                        recent8.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 9
                        recent9.IsEnabled = True
                        recent9.Visibility = Visibility.Visible
                        recent9.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 10
                        recent10.IsEnabled = True
                        recent10.Visibility = Visibility.Visible
                        recent10.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 11
                        recent11.IsEnabled = True
                        recent11.Visibility = Visibility.Visible
                        recent11.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 12
                        recent12.IsEnabled = True
                        recent12.Visibility = Visibility.Visible
                        recent12.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 13
                        recent13.IsEnabled = True
                        recent13.Visibility = Visibility.Visible
                        recent13.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 14
                        recent14.IsEnabled = True
                        recent14.Visibility = Visibility.Visible
                        recent14.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                    Case 15
                        recent15.IsEnabled = True
                        recent15.Visibility = Visibility.Visible
                        recent15.Content = String.Concat(NameBook_Fa(rs.Fields("book").Value), " - ", Trim(Str(rs.Fields("chapter").Value) & " : " & Trim(Str(rs.Fields("Verse").Value))))
                End Select
                rs.MoveNext()
            Next
            rs.Close()
            cn.Close()
            unlock((AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(1) + "\markup.dat"))

        Catch ex As Exception
            unlock((AppDomain.CurrentDomain.BaseDirectory + "brariren\" + folderpath(1) + "\markup.dat"))
        End Try
    End Sub
#End Region
    Private Sub RadRibbonButton7_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton7.Click
        ' On Error Resume Next makes any failure skip to the next statement, so the click never
        ' raises an error.
        On Error Resume Next

        ' Tab numbers 0 and 1 both map to slot 0 of fd and biblefilename, and tab n maps to n-1.
        ' loadrecentbooks reaches the same slot by another route.
        Dim index As Byte = TabDocReader.giveTab
        If index = 0 Then
            index = 0
        Else
            index = index - 1
        End If
        CopyDataToClipboard(fd(index), index)
    End Sub

    ''' <summary>
    ''' Copies the text from the second block through the third block of the document (indexes 1 and
    ''' 2). If the document has fewer blocks, ElementAtOrDefault yields Nothing, and the resulting
    ''' failure is passed over by On Error Resume Next.
    ''' </summary>
    Private Sub CopyDataToClipboard(ByVal flowDoc As FlowDocument, index As Byte)
        On Error Resume Next
        Dim flowDocumentTextRange As New TextRange(flowDoc.Blocks.ElementAtOrDefault(1).ContentStart, flowDoc.Blocks.ElementAtOrDefault(2).ContentEnd)
        Using stream As New MemoryStream()
            flowDocumentTextRange.Save(stream, DataFormats.Text)
            ' The clipboard text is the range's plain text, a separator line, a Persian credit
            ' line with the TabName of biblefilename at the same slot, and a link, joined with
            ' carriage returns.
            Dim data1 As String = String.Concat(flowDocumentTextRange.Text, vbCr & " ---- " & vbCr & " نرم‌افزار مژده  -  ترجمه ", biblefilename(index).TabName, vbCr & "http://www.scripture-reader.example")
            System.Windows.Clipboard.SetText(data1)

        End Using
    End Sub

    ''' <summary>
    ''' Copies the current selection of the reader fdr at the active tab's slot and adds the same
    ''' credit line that CopyDataToClipboard builds.
    ''' </summary>
    Private Sub RadRibbonButton8_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton8.Click
        On Error Resume Next
        Dim index As Byte = TabDocReader.giveTab
        If index = 0 Then
            index = 0
        Else
            index = index - 1
        End If
        Dim selectionStart As TextPointer = fdr(index).Selection.Start
        Dim selectionEnd As TextPointer = fdr(index).Selection.End
        Dim flowDocumentTextRange As New TextRange(selectionStart, selectionEnd)

        Using stream As New MemoryStream()
            flowDocumentTextRange.Save(stream, DataFormats.Text)

            ' An empty selection shows a right-to-left Persian message asking the user to select
            ' text, and leaves the clipboard untouched.
            If flowDocumentTextRange.Text.Length = 0 Then
                MsgBox("لطفا بخشی از متن را انتخاب کنید.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار مژده")

                Exit Sub
            Else

                Dim data1 As String = String.Concat(flowDocumentTextRange.Text, vbCr & " ---- " & vbCr & " نرم‌افزار مژده  -  ترجمه ", biblefilename(index).TabName, vbCr & "http://www.scripture-reader.example")

                System.Windows.Clipboard.SetText(data1)

            End If

        End Using


    End Sub
    ''' <summary>
    ''' Recent entries are listed newest first, so slot 1 is the lower bound: undo is disabled here
    ''' and redo is enabled.
    ''' </summary>
    Private Sub recent1_Click(sender As Object, e As RoutedEventArgs) Handles recent1.Click
        loadrecentbooks(recent1.Content)
        undoredo = 1
        undo.IsEnabled = False
        redo.IsEnabled = True
    End Sub

    ''' <summary>
    ''' The middle slots enable both undo and redo and store their slot number in undoredo, which
    ''' undo_Click steps from.
    ''' </summary>
    Private Sub recent2_Click(sender As Object, e As RoutedEventArgs) Handles recent2.Click
        loadrecentbooks(recent2.Content)
        undoredo = 2
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent3_Click(sender As Object, e As RoutedEventArgs) Handles recent3.Click
        loadrecentbooks(recent3.Content)
        undoredo = 3
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent4_Click(sender As Object, e As RoutedEventArgs) Handles recent4.Click
        loadrecentbooks(recent4.Content)
        undoredo = 4
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent5_Click(sender As Object, e As RoutedEventArgs) Handles recent5.Click
        loadrecentbooks(recent5.Content)
        undoredo = 5
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent6_Click(sender As Object, e As RoutedEventArgs) Handles recent6.Click
        loadrecentbooks(recent6.Content)
        undoredo = 6
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent7_Click(sender As Object, e As RoutedEventArgs) Handles recent7.Click
        loadrecentbooks(recent7.Content)
        undoredo = 7
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent8_Click(sender As Object, e As RoutedEventArgs) Handles recent8.Click
        loadrecentbooks(recent8.Content)
        undoredo = 8
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent9_Click(sender As Object, e As RoutedEventArgs) Handles recent9.Click
        loadrecentbooks(recent9.Content)
        undoredo = 9
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent10_Click(sender As Object, e As RoutedEventArgs) Handles recent10.Click
        loadrecentbooks(recent10.Content)
        undoredo = 10
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent11_Click(sender As Object, e As RoutedEventArgs) Handles recent11.Click
        loadrecentbooks(recent11.Content)
        undoredo = 11
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent12_Click(sender As Object, e As RoutedEventArgs) Handles recent12.Click
        loadrecentbooks(recent12.Content)
        undoredo = 12
        undo.IsEnabled = True
        redo.IsEnabled = True
    End Sub
    Private Sub recent13_Click(sender As Object, e As RoutedEventArgs) Handles recent13.Click
        loadrecentbooks(recent13.Content)
        undoredo = 13
        undo.IsEnabled = True
        ' 13 is the most rows Loadrecent reads, so this slot turns redo off.
        redo.IsEnabled = False
    End Sub
    ''' <summary>
    ''' Slot 14 stores its number but leaves the undo and redo buttons as they were.
    ''' </summary>
    Private Sub recent14_Click(sender As Object, e As RoutedEventArgs) Handles recent14.Click
        loadrecentbooks(recent14.Content)
        undoredo = 14
    End Sub
    ''' <summary>
    ''' Parses a label written by Loadrecent back into book, chapter and verse and sets them on
    ''' BibleChapterandVerseInfo. It then refreshes the title, verse text, markup and note of the
    ''' active tab. Any failure, such as a label without "-" or ":", is swallowed, and whatever was
    ''' set before the failure stays.
    ''' </summary>
    Sub loadrecentbooks(recentBook As String)
        Try
            Dim strSplit1() As String
            ' Only parts 0 and 1 are used, so the book name must not contain a hyphen. For
            ' example, "N - 3 : 16" splits into "N " and " 3 : 16".
            strSplit1 = recentBook.Split("-"c)
            ' The trimmed name is looked up with selectbooknumber_FA to get the book number.
            BibleChapterandVerseInfo.Booknumber = Trim(BibleChapterandVerseInfo.selectbooknumber_FA(Trim(strSplit1(0))))
            Dim strsprilt2() As String
            strsprilt2 = strSplit1(1).Split(":"c)
            BibleChapterandVerseInfo.Bookchapter = Trim(strsprilt2(0))
            ' Str produces "Null" for a missing verse in Loadrecent, so such entries open at verse
            ' 1.
            If Trim(strsprilt2(1)) = "Null" Then
                BibleChapterandVerseInfo.Versenumber = 1
            Else
                BibleChapterandVerseInfo.Versenumber = Trim(strsprilt2(1))
            End If
            titlebar()
            ' A tab number of 0 is treated as 1, so fd gets slot 0 for tabs 0 and 1, while
            ' LoadMarkup receives the unshifted number.
            Dim index As Byte = TabDocReader.giveTab
            If index = 0 Then index = 1
            AddVerse(fd(index - 1))
            LoadMarkup(index, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter)
            fd(index - 1).Focus()
            txtNote.Text = Note.LoadNote
            Addreferenceforfiesttime()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Steps undoredo one entry toward the newest and opens that entry through recentloader.
    ''' </summary>
    Private Sub undo_Click(sender As Object, e As RoutedEventArgs) Handles undo.Click
        Try
            ' Reloading first refreshes minundoredo from the table, so the bound check below uses
            ' the current row count.
            Loadrecent()
            ' Example with minundoredo 1: from 3, the test 2 > 1 holds, and undoredo becomes 2
            ' with both buttons enabled. From 2, the test 1 > 1 fails, undoredo is pinned to 1 and
            ' undo is disabled, while redo keeps its prior state.
            If (undoredo - 1 > minundoredo) Then
                undoredo = undoredo - 1
                undo.IsEnabled = True
                redo.IsEnabled = True
            Else
                undoredo = minundoredo
                undo.IsEnabled = False
            End If
            ' recentloader gets the slot only after the bound check, so it is never called with a
            ' value below minundoredo.
            recentloader(undoredo)

        Catch ex As Exception
        End Try
    End Sub

End Class
