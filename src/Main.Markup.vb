' Handles the ribbon and window commands of the main window, mostly formatting of the text
' readers. Each formatting button finds the active reader through TabDocReader.giveTab and indexes
' fdr with that tab number minus one. It styles the current selection, then passes the selection's
' plain-text offsets, minus 2, to SaveMarkup with the current book and chapter. The clear button
' passes the same offsets to DeleteMarkup instead. LoadMarkup reads the stored rows for one tab,
' book and chapter from markup.dat, turns their offsets back into positions with GetPoint, and
' reapplies each formatting action. The file also opens web links by hyperlink name, compacts five
' parallel-text boxes, and handles the exit button.
Imports Telerik.Windows
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.RadRibbonBar

Imports Telerik.Windows.Controls.Carousel
Imports System.Windows.Markup
Imports ADODB
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Media.Animation
Imports System.Windows.Forms
Imports System.Windows.Media
Imports System.Windows

Imports System.Windows.Controls
Imports System.Windows.Documents


Partial Public Class Main
    Inherits System.Windows.Window

    ''' <summary>
    ''' Chooses the address by the clicked Hyperlink's Name and passes it to explorer.exe; two of
    ''' the names open two addresses each. Names not listed open nothing. Because errors are
    ''' skipped, a sender that is not a Hyperlink also ends with nothing opened, since a missing
    ''' name matches no case.
    ''' </summary>
    Public Sub runhyperlink(sender As Object, e As RoutedEventArgs)
        On Error Resume Next
        Dim url As String
        Dim link As Hyperlink = CType(sender, Hyperlink)
        Dim linkName As String = link.Name
        Select Case linkName
            Case "BrarirenSoftware"
                url = "http://www.software-home.example"
                Process.Start("explorer.exe", url)
                url = "http://www.software-mirror.example"
                Process.Start("explorer.exe", url)
            Case "Elam"
                url = "http://www.Elam.com"
                Process.Start("explorer.exe", url)
                url = "http://www.Kalameh.com"
                Process.Start("explorer.exe", url)
            Case "Anjoman"
                url = "http://www.unitedbiblesocieties.org/"
                Process.Start("explorer.exe", url)
            Case "Biblica"
                url = "http://www.biblica.com/"
                Process.Start("explorer.exe", url)
            Case "Kanoneketab"
                url = "http://kanoneketab.com/"
                Process.Start("explorer.exe", url)
        End Select
    End Sub
    ''' <summary>
    ''' Moves the filled parallel boxes up so they keep their order with no gaps, puts a single
    ''' space in the rest, and returns how many are filled. Example: boxes "A", " ", "B", " ", "C"
    ''' become "A", "B", "C", " ", " " and the result is 3.
    ''' </summary>
    Public Function SortArrayParallel() As Byte
        Dim parallels(4) As String
        Dim count As Byte
        Dim selected(4) As String
        count = 0
        Dim position As Byte
        ' A box counts as empty only when its text is exactly one space, so an empty string counts
        ' as filled. Each filled box leaves its number in selected; blank slots stay Nothing and
        ' match no case below.
        If Parallel1.Text <> " " Then
            count += 1
            selected(0) = "1"
        End If
        If Parallel2.Text <> " " Then
            count += 1
            selected(1) = "2"
        End If
        If Parallel3.Text <> " " Then
            count += 1
            selected(2) = "3"
        End If
        If Parallel4.Text <> " " Then
            count += 1
            selected(3) = "4"
        End If
        If Parallel5.Text <> " " Then
            count += 1
            selected(4) = "5"
        End If
        ' With no filled boxes, count is 0 and this makes an empty array, so the refill loop is
        ' skipped and the result is 0.
        ReDim Preserve parallels(count - 1)
        position = 0
        ' Walks the slots in box order, so position is the next free index in parallels and ends
        ' equal to count.
        For i As Integer = LBound(selected) To UBound(selected)
            Select Case selected(i)
                Case "1"
                    parallels(position) = Parallel1.Text
                    position += 1
                Case "2"
                    parallels(position) = Parallel2.Text
                    position += 1
                Case "3"
                    parallels(position) = Parallel3.Text
                    position += 1
                Case "4"
                    parallels(position) = Parallel4.Text
                    position += 1
                Case "5"
                    parallels(position) = Parallel5.Text
                    position += 1
            End Select
        Next
        ' All five boxes are blanked first so that the ones past the last filled entry stay as a
        ' single space after the refill.
        Parallel1.Text = " "
        Parallel2.Text = " "
        Parallel3.Text = " "
        Parallel4.Text = " "
        Parallel5.Text = " "
        For j As Integer = LBound(parallels) To UBound(parallels)
            Select Case j
                Case 0
                    Parallel1.Text = parallels(j)
                Case 1
                    Parallel2.Text = parallels(j)
                Case 2
                    Parallel3.Text = parallels(j)
                Case 3
                    Parallel4.Text = parallels(j)
                Case 4
                    Parallel5.Text = parallels(j)
            End Select
        Next
        Return position
    End Function
    Private Sub RibbonGroup_LaunchDialog(sender As Object, e As RadRoutedEventArgs)
        Telerik.Windows.Controls.RadWindow.Alert("Show Group Options")
    End Sub
    Private Sub QuickStyles_ActivatePreview(sender As Object, e As RadRoutedEventArgs)
        Dim item As RadGalleryItem = TryCast(e.OriginalSource, RadGalleryItem)
        If item IsNot Nothing Then
            Dim imagePath As String = "/RibbonBar/IconMSOffice/" & item.Name & ".png"
        End If
    End Sub
    Private Sub QuickStyles_DeactivatePreview(sender As Object, e As RadRoutedEventArgs)
        Dim gallery As RadRibbonGallery = TryCast(sender, RadRibbonGallery)
        If gallery.SelectedItem IsNot Nothing Then
            Dim imagePath As String = "/RibbonBar/IconMSOffice/" & TryCast(gallery.SelectedItem, RadGalleryItem).Name & ".png"
        End If
    End Sub
    Private Sub RibbonApplicationMenuItem_Hover(sender As Object, e As RadRoutedEventArgs)
        ' Closes any open popups of the application menu when one of its items is hovered.
        radRibbonBar1.ApplicationMenu.HideInternalPopups()
    End Sub
    ''' <summary>
    ''' Makes the selection in the active reader bold and records it through SaveMarkup. The other
    ''' formatting handlers below follow the same steps, with only the property and the action name
    ''' changed.
    ''' </summary>
    Private Sub BoldButton_Click(sender As Object, e As RoutedEventArgs) Handles BoldButton.Click
        On Error Resume Next
        ' A tab number of 0 is treated as tab 1, so the reader index num - 1 is never negative.
        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If
        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)

        Dim cursorPos As Integer
        ' Both offsets are plain-text lengths from the start of the document to each end of the
        ' selection, so they don't depend on how formatting splits the runs. In TextRange text,
        ' each paragraph break counts as two characters.
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        tr.ApplyPropertyValue(Inline.FontWeightProperty, FontWeights.Bold)

        ' Example: a selection of four characters that starts ten characters in gives lengths 10
        ' and 14, which are passed as 8 and 12. Under On Error Resume Next, a failure on an
        ' earlier line still lets this call run.
        SaveMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2, "Bold")
        ' Keyboard focus returns to the reader so typing goes on there, not on the ribbon button.
        fdr(num - 1).Focus()
    End Sub
    Private Sub ItalicButton_Click(sender As Object, e As RoutedEventArgs) Handles ItalicButton.Click

        On Error Resume Next
        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If
        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)
        Dim cursorPos As Integer
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        tr.ApplyPropertyValue(Inline.FontStyleProperty, FontStyles.Italic)

        SaveMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2, "Italic")
        fdr(num - 1).Focus()
    End Sub
    Private Sub UnderlineButton_Click(sender As Object, e As RoutedEventArgs) Handles UnderlineButton.Click
        On Error Resume Next
        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If
        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)
        Dim cursorPos As Integer
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        ' Setting TextDecorations replaces the whole decoration set, so underlining strikethrough
        ' text removes the strikethrough, and the strikethrough button does the reverse.
        tr.ApplyPropertyValue(Inline.TextDecorationsProperty, TextDecorations.Underline)

        SaveMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2, "Underline")
        fdr(num - 1).Focus()
    End Sub
    Private Sub RadRibbonToggleButton1_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonToggleButton1.Click
        On Error Resume Next
        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If
        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)
        Dim cursorPos As Integer
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        tr.ApplyPropertyValue(Inline.TextDecorationsProperty, TextDecorations.Strikethrough)
        SaveMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2, "Strikethrough")
        fdr(num - 1).Focus()
    End Sub
    Private Sub RadRibbonButton1_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton1.Click

        On Error Resume Next

        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If

        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)
        Dim cursorPos As Integer
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        ' Subscript and superscript use the same BaselineAlignment property, so applying one
        ' replaces the other on that text, while each is saved as its own action.
        tr.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Subscript)
        SaveMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2, "Subscript")
        fdr(num - 1).Focus()

    End Sub
    Private Sub RadRibbonButton2_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton2.Click
        On Error Resume Next
        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If
        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)
        Dim cursorPos As Integer
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        tr.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Superscript)
        SaveMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2, "Superscript")
        fdr(num - 1).Focus()

    End Sub
    ''' <summary>
    ''' Resets weight, style, variants and baseline, sets the text black on white, then asks
    ''' DeleteMarkup to drop the records for the same offsets. Unlike the other handlers, it does
    ''' not return focus to the reader.
    ''' </summary>
    Private Sub RadRibbonButton3_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton3.Click
        On Error Resume Next
        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If
        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)
        Dim cursorPos As Integer
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        tr.ApplyPropertyValue(Inline.FontWeightProperty, FontWeights.Normal)
        tr.ApplyPropertyValue(Inline.TextDecorationsProperty, Inline.TextDecorationsProperty.DefaultMetadata.CoerceValueCallback)
        tr.ApplyPropertyValue(Inline.FontStyleProperty, FontStyles.Normal)
        tr.ApplyPropertyValue(Typography.VariantsProperty, FontVariants.Normal)
        tr.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Baseline)
        tr.ApplyPropertyValue(Inline.ForegroundProperty, Brushes.Black)
        tr.ApplyPropertyValue(Inline.BackgroundProperty, Brushes.White)
        DeleteMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2)
        ' st and en are set to 0 here, the same as at the start of LoadMarkup.
        st = 0
        en = 0
    End Sub
    Private Sub RadRibbonButton5_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton5.Click
        On Error Resume Next
        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If
        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)
        Dim cursorPos As Integer
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        ' Saved as "Background"; LoadMarkup gives that action a yellow brush again.
        tr.ApplyPropertyValue(Inline.BackgroundProperty, Brushes.Yellow)
        SaveMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2, "Background")
        fdr(num - 1).Focus()
    End Sub
    Private Sub RadRibbonButton6_Click(sender As Object, e As RoutedEventArgs) Handles RadRibbonButton6.Click
        On Error Resume Next
        Dim num As Byte = TabDocReader.giveTab
        If num = 0 Then
            num = 1
        End If
        Dim startpoint As TextPointer
        Dim endPoint As TextPointer
        startpoint = fdr(num - 1).Selection.Start
        endPoint = fdr(num - 1).Selection.End
        Dim tr As New TextRange(startpoint, endPoint)
        Dim cursorPos As Integer
        cursorPos = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.Start).Text.Length
        Dim cursorPos2 As Integer
        cursorPos2 = New TextRange(fdr(num - 1).Document.ContentStart, fdr(num - 1).Selection.End).Text.Length
        ' Saved as "Foreground"; LoadMarkup reapplies it in red.
        tr.ApplyPropertyValue(Inline.ForegroundProperty, Brushes.Red)
        SaveMarkup(num, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter, cursorPos - 2, cursorPos2 - 2, "Foreground")
        fdr(num - 1).Focus()
    End Sub
    ''' <summary>
    ''' Walks forward one symbol at a time and counts only positions that follow text, or the very
    ''' start of the content. Element boundaries such as run and paragraph edges are passed over
    ''' without being counted. If charCount is 0 or less, start is returned. At the end of the document, the
    ''' last position reached is returned instead of failing.
    ''' </summary>
    Public Function GetPoint(start As TextPointer, charCount As Integer) As TextPointer
        ' Trace for a paragraph whose first run is "abc", starting at ContentStart with charCount
        ' 3. The start has no backward context and counts 1. The positions after the paragraph and
        ' run openings do not count. The positions after "a" and "b" count 2 and 3, and the
        ' pointer has moved past "c" when the loop ends.
        Dim count As Integer = 0
        Dim pointer As TextPointer = start
        While count < charCount
            If pointer.GetPointerContext(LogicalDirection.Backward) = TextPointerContext.Text Or pointer.GetPointerContext(LogicalDirection.Backward) = TextPointerContext.None Then
                count += 1
            End If

            ' GetPositionAtOffset returns Nothing past the end of the content, so the walk stops
            ' at the last position it reached.
            If pointer.GetPositionAtOffset(1, LogicalDirection.Forward) Is Nothing Then
                Return pointer
            End If
            pointer = pointer.GetPositionAtOffset(1, LogicalDirection.Forward)
        End While
        Return pointer
    End Function
    Private Sub RadButton1_Click(sender As Object, e As RoutedEventArgs) Handles RadButton1.Click

        ' End stops the program right away, so SaveversonExit must finish all saving before this
        ' line.
        Call SaveversonExit()
        End
    End Sub
    ''' <summary>
    ''' Reapplies every stored mark for one translation tab, book and chapter. tabNumber must be
    ''' a numeric tab number: CInt of anything else throws, and the Catch swallows it.
    ''' </summary>
    Public Sub LoadMarkup(tabNumber As String, Book As Integer, chapter As Integer)

        ' The connection is created outside the Try so the Catch can still close it when a later
        ' step fails.
        Dim objConn As ADODB.Connection = New ADODB.Connection
        Try
            st = 0
            en = 0

            Dim objRS As ADODB.Recordset = New ADODB.Recordset
            Dim strSQL As String = String.Empty
            Dim connStr As String = String.Empty
            ' The same unlock call on markup.dat runs before the database is opened, and again
            ' after it is closed, on both the normal and the error path.
            unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(1) & "\markup.dat")
            connStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(1) & "\markup.dat"

            objConn.Open(connStr)
            ' tabNumber is converted with CInt and book and chapter are Integers, so the query
            ' contains only digits for these three values.
            strSQL = " SELECT * FROM  Overlay where ( translatetab =" & CInt(tabNumber) & ") And ( book =" & Book & ") And ( chapter =" & chapter & ")"
            ' A keyset cursor is used because it gives a real RecordCount, which the loop below
            ' needs as its upper bound.
            objRS.Open(strSQL, objConn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            For i = 1 To objRS.RecordCount
                ' The row's translatetab picks the reader. The WHERE clause makes it equal to
                ' tabNumber.
                Dim select1 As TextSelection = Me.fdr(CInt(objRS.Fields("translatetab").Value - 1)).Selection
                Dim docStart As TextPointer = Me.fdr(CInt(objRS.Fields("translatetab").Value - 1)).Document.ContentStart
                ' Example: a row with st 12 and en 20 gives length 8, so the selection runs from
                ' GetPoint(docStart, 10) to GetPoint(docStart, 18); both ends are measured from
                ' the document start.
                Dim start1 As TextPointer = Me.GetPoint(docStart, (objRS.Fields("st").Value - 2))
                Dim length1 As Integer = objRS.Fields("en").Value - objRS.Fields("st").Value
                Dim end1 As TextPointer = Me.GetPoint(docStart, ((objRS.Fields("st").Value - 2) + length1))
                select1.Select(start1, end1)
                ' The action text must match one of the names used by the formatting buttons; a
                ' row with any other action changes the selection but applies nothing.
                Select Case objRS.Fields("action").Value
                    Case "Bold"
                        select1.ApplyPropertyValue(Inline.FontWeightProperty, FontWeights.Bold)
                    Case "Italic"
                        select1.ApplyPropertyValue(Inline.FontStyleProperty, FontStyles.Italic)
                    Case "Underline"
                        select1.ApplyPropertyValue(Inline.TextDecorationsProperty, TextDecorations.Underline)
                    Case "Strikethrough"
                        select1.ApplyPropertyValue(Inline.TextDecorationsProperty, TextDecorations.Strikethrough)
                    Case "Subscript"
                        select1.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Subscript)
                    Case "Superscript"
                        select1.ApplyPropertyValue(Inline.BaselineAlignmentProperty, BaselineAlignment.Superscript)
                    Case "Background"
                        select1.ApplyPropertyValue(Inline.BackgroundProperty, New SolidColorBrush(Windows.Media.Colors.Yellow))
                    Case "Foreground"
                        select1.ApplyPropertyValue(Inline.ForegroundProperty, Brushes.Red)
                End Select

                ' Without MoveNext the loop would apply the first row RecordCount times.
                objRS.MoveNext()
            Next

            ' Applying each mark moved the reader's selection, so it is set once more at the end.
            ' When st and en are still 0 from the reset above, both ends are the document start
            ' and the selection is empty.
            Dim select2 As TextSelection = Me.fdr(CInt(tabNumber) - 1).Selection
            Dim docStart2 As TextPointer = Me.fdr(CInt(tabNumber) - 1).Document.ContentStart
            Dim start2 As TextPointer = Me.GetPoint(docStart2, Me.st)
            Dim length2 As Integer = Me.en - Me.st
            Dim end2 As TextPointer = Me.GetPoint(docStart2, (Me.st + length2))
            select2.Select(start2, end2)


            objRS.Close()

            objConn.Close()
            unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(1) & "\markup.dat")

        Catch ex As Exception
            ' Any error in the Try lands here, including a non-numeric tabNumber, and no error
            ' reaches the caller. The connection is closed only if it was opened.
            If objConn.State = ADODB.ObjectStateEnum.adStateOpen Then objConn.Close()
            unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(1) & "\markup.dat")
        End Try


    End Sub
End Class
