' Builds and drives the right-hand book tree: it fills the tree with 66 book nodes and their
' chapter nodes, fills the search range and style combo boxes, and rebuilds a tab's third document
' block to highlight a search term. Selecting a node writes the shared BibleChapterandVerseInfo
' position and then reloads the verses, the note, the commentary, the parallel text, the recent
' list, the title and the markup. A book node, or any failure in the chapter path, falls back to
' opening the book at chapter 1. BookTree_Loaded attaches the Selected handler only after it sets
' the saved position, so that first selection triggers no reload.
Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Documents
Imports Telerik.Windows.Controls
Imports System.Windows.Threading
Imports System.Windows.Forms
Imports System.Windows
Imports System.Windows.Markup
Partial Public Class Main
    Inherits System.Windows.Window

    ''' <summary>
    ''' tabnumber is 1-based and indexes fdr. Only the third block (index 2) is rewritten. Any
    ''' exception, such as a document with fewer than three blocks, is swallowed and leaves the
    ''' document as it was.
    ''' </summary>
    Private Sub Highlightsearchresults(ByVal tabnumber As Byte, _
                                       ByVal strnghighligh As String)
        Try
            Dim myarr As Block()
            myarr = fdr(tabnumber - 1).Document.Blocks.Where(Function(xy) True).ToArray

            Dim paragr3 As Paragraph = TryCast(myarr(2), Paragraph)

            Dim fullParagraph As String
            Dim modifiedParagraph As String

            ' Only Run text is collected, so text held in other inline types is dropped when the
            ' paragraph is rebuilt.
            fullParagraph = GetTextFromParagraph(paragr3)
            ' The paragraph is rebuilt from its text below, so its old runs go first.
            paragr3.Inlines.Clear()

            If String.IsNullOrEmpty(strnghighligh.ToString) Then
                paragr3.Inlines.Add(New Run With {.Text = fullParagraph, .Foreground = New System.Windows.Media.SolidColorBrush(Colors.Black)})
            ElseIf fullParagraph.Contains(strnghighligh) Then
                modifiedParagraph = fullParagraph
                Dim textParts As String()
                ' Splits at the first match, emits the text before it and a yellow match, then
                ' repeats on the remainder. Example: "abcabX" with "ab" gives "", then ab, then
                ' "c", then ab; the remainder "X" no longer matches and is added after the loop.
                Do
                    textParts = GetTextParts(modifiedParagraph, strnghighligh)
                    If Not String.IsNullOrEmpty(textParts(0)) Then
                        paragr3.Inlines.Add(New Run With {.Text = textParts(0)})
                    End If

                    paragr3.Inlines.Add(New Run With {.Text = strnghighligh, .Background = New System.Windows.Media.SolidColorBrush(Colors.Yellow)})
                    modifiedParagraph = textParts(1)
                Loop While Not String.IsNullOrEmpty(modifiedParagraph) AndAlso modifiedParagraph.Contains(strnghighligh)

                If Not String.IsNullOrEmpty(modifiedParagraph) Then
                    paragr3.Inlines.Add(New Run With {.Text = modifiedParagraph})
                End If
            Else

                paragr3.Inlines.Add(New Run With {.Text = fullParagraph, .Foreground = New System.Windows.Media.SolidColorBrush(Colors.Black)})
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Joins the text of the paragraph's Run inlines in document order. A paragraph with no runs
    ''' gives an empty string.
    ''' </summary>
    Private Function GetTextFromParagraph(ByVal paragraph As Paragraph) As String

        Dim ret As New System.Text.StringBuilder()

        For Each In1 As Run In paragraph.Inlines.Where(Function(i) TypeOf i Is Run)
            ret.Append(In1.Text)
        Next

        Return ret.ToString()

    End Function

    ''' <summary>
    ''' Returns a two-element array holding the text before and after the first occurrence. Callers
    ''' check Contains first, because IndexOf returns -1 when there is no match and Substring would
    ''' then throw.
    ''' </summary>
    Private Function GetTextParts(ByVal original As String, _
                                  ByVal textToFind As String) As String()
        Dim returnArray As String() = New String(1) {}
        Dim findStart As Integer = original.IndexOf(textToFind)
        returnArray(0) = original.Substring(0, findStart)
        returnArray(1) = original.Substring(findStart + textToFind.Length)
        Return returnArray
    End Function

    Public Sub FillBibleBookTreeViewinrightpanel()
        BookTree.Items.Clear()
        ' Book numbers run 1 to 66. Books 1–39 are shown green and the rest red.
        For Bo As Byte = 1 To 66

            Dim parentItem As New RadTreeViewItem()
            parentItem.Header = BibleChapterandVerseInfo.NameBook_Fa(Bo)
            ' Az and Ta receive the same book names in the same order, so index 0 is the first
            ' book and index 65 is the last.
            Az.Items.Add(BibleChapterandVerseInfo.NameBook_Fa(Bo))
            Ta.Items.Add(BibleChapterandVerseInfo.NameBook_Fa(Bo))
            If Bo <= 39 Then
                parentItem.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Green)
            Else
                parentItem.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Red)
            End If

            BookTree.Items.Add(parentItem)
            For c As Byte = 1 To BibleChapterandVerseInfo.ChapterCount(Bo)
                Dim childItem As New RadTreeViewItem()
                ' Str puts a leading space before positive numbers, hence the Trim. The header
                ' format "Short-Chapter" is what Selected splits on "-" and what BookTree_Loaded
                ' rebuilds as a path.
                childItem.Header = Trim(BibleChapterandVerseInfo.NameBook_Fa_Short(Bo)) + "-" + (Trim(Str(c)))
                parentItem.Items.Add(childItem)
            Next
        Next

        ' The search range starts out as the full span from the first book to the last.
        Az.Text = Az.Items(0).ToString()
        Ta.Text = Ta.Items(65).ToString()
        limitbible.Items.Add("کل کتاب مقدس")
        limitbible.Items.Add("عهد عتیق")
        limitbible.Items.Add("عهد جدید")
        limitbible.Text = limitbible.Items(0).ToString()

        SearchStyle.Items.Add("جستجوی عبارت مورد نظر در تمامی کلمه‌ها")
        SearchStyle.Items.Add("جستجوی عبارت مورد نظر به تنهایی")
        SearchStyle.Text = SearchStyle.Items(0).ToString()
    End Sub

    Public Sub Selected(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            Dim booknumformbooktre As Byte
            Dim RadTreeSelItem As RadTreeView = CType(sender, RadTreeView)
            Dim selecteditem As RadTreeViewItem = TryCast(RadTreeSelItem.SelectedItems(0), RadTreeViewItem)
            Dim outputofselitem As String() = Split(RadTreeSelItem.SelectedItem.ToString, "-")
            ' The book comes from the parent node's text and the chapter from the text after "-"
            ' in the selected node. The verse always restarts at 1.
            booknumformbooktre = BibleChapterandVerseInfo.selectbooknumber_FA(selecteditem.ParentItem.ToString)
            BibleChapterandVerseInfo.Booknumber = booknumformbooktre
            BibleChapterandVerseInfo.Bookchapter = outputofselitem(1)
            BibleChapterandVerseInfo.Versenumber = 1
            Dim CTlocal As Byte
            ' A giveTab of 0 is treated as tab 1. fd is indexed from 0, hence the -1.
            If TabDocReader.giveTab = 0 Then
                CTlocal = 1
            Else
                CTlocal = TabDocReader.giveTab
            End If

            ' The shared position is written above, before these calls. None of them except
            ' LoadMarkup is given the book or chapter as an argument.
            AddVerse(fd(CTlocal - 1))
            txtNote.Text = Note.LoadNote()
            addcommentarytext(0)
            If Comentarytree.Items.Count > 0 Then Comentarytree.SelectedItem = Comentarytree.Items(0)

            Dim CTinsort As Byte = SortArrayParallel()
            TextParallel.Blocks.Clear()
            TextParallel.FontSize = 18

            Global.Brariren.RecentBook.SaveRecent()

            Loadrecent()
            titlebar()

            Dim CTinMarkup As Byte

            CTinMarkup = TabDocReader.giveTab
            If CTinMarkup = 0 Then
                CTinMarkup = 1
            End If

            LoadMarkup(CTinMarkup, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter)


            fd(CTinMarkup - 1).Focus()

            Addreferenceforfiesttime()
        Catch ex As Exception

            ' Any exception in the chapter path, such as a selection without a parent book, goes
            ' here and the selection is opened as a whole book.
            selectparentbooktree(sender)

        End Try


    End Sub
    ''' <summary>
    ''' Repeats the reload sequence of Selected, but reads the book from the selected node itself
    ''' and fixes the chapter at 1. Errors here are swallowed.
    ''' </summary>
    Private Sub selectparentbooktree(ByVal sender As Object)

        Try

            Dim bookadded As Byte
            Dim RadTreeSelItem As RadTreeView = CType(sender, RadTreeView)
            Dim selecteditem As RadTreeViewItem = TryCast(RadTreeSelItem.SelectedItems(0), RadTreeViewItem)

            bookadded = BibleChapterandVerseInfo.selectbooknumber_FA(selecteditem.ToString)
            BibleChapterandVerseInfo.Booknumber = bookadded
            BibleChapterandVerseInfo.Bookchapter = 1
            BibleChapterandVerseInfo.Versenumber = 1
            Dim CTlocal As Byte
            If TabDocReader.giveTab = 0 Then
                CTlocal = 1
            Else
                CTlocal = TabDocReader.giveTab
            End If

            AddVerse(fd(CTlocal - 1))
            txtNote.Text = Note.LoadNote()
            addcommentarytext(0)
            If Comentarytree.Items.Count > 0 Then Comentarytree.SelectedItem = Comentarytree.Items(0)

            Dim CTinsort As Byte = SortArrayParallel()
            TextParallel.Blocks.Clear()

            TextParallel.FontSize = 18
            Global.Brariren.RecentBook.SaveRecent()

            Loadrecent()

            titlebar()

            Dim CTinMarkup As Byte

            CTinMarkup = TabDocReader.giveTab
            If CTinMarkup = 0 Then
                CTinMarkup = 1
            End If

            LoadMarkup(CTinMarkup, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter)

            fd(CTinMarkup - 1).Focus()
            Addreferenceforfiesttime()
        Catch ex As Exception
        End Try

    End Sub
    Private Sub BookTree_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles BookTree.Loaded
        Try
            FillBibleBookTreeViewinrightpanel()
            BookTree.SelectionMode = System.Windows.Controls.SelectionMode.Single
            ' Before the chapter node is selected by path, the saved book's node is selected by
            ' its 0-based index.
            BookTree.SelectedItem = BookTree.Items(BibleChapterandVerseInfo.Booknumber - 1)
            ' The path "BookName|Short-Chapter" matches the parent and child headers built in
            ' FillBibleBookTreeViewinrightpanel, using "|" as the separator set on the next line.
            Dim path As String = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & "|" & Trim(BibleChapterandVerseInfo.NameBook_Fa_Short(BibleChapterandVerseInfo.Booknumber)) & "-" & Trim(Str(BibleChapterandVerseInfo.Bookchapter))
            BookTree.PathSeparator = "|"
            BookTree.ExpandItemByPath(path)
            BookTree.GetItemByPath(path, "|")
            BookTree.Items.MoveCurrentToPosition(BibleChapterandVerseInfo.Booknumber - 1)
            BookTree.SelectedItem = BookTree.GetItemByPath(path)
            ' The handler is attached last, so the programmatic selections above do not run the
            ' reload logic.
            AddHandler BookTree.SelectionChanged, AddressOf Selected

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.MsgBoxRtlReading + MsgBoxStyle.MsgBoxRight, "نرم‌افزار مژده")
            MsgBox("مشکل در نحوه بارگذاری کتاب‌ها ایجاد شده است، لطفا برنامه رو مجددا اجرا کنید.", MsgBoxStyle.MsgBoxRtlReading + MsgBoxStyle.MsgBoxRight, "نرم‌افزار مژده")

            ' On a load failure, a fixed position is stored and saved through SaveversonExit, and
            ' then End terminates the application.
            BibleChapterandVerseInfo.Booknumber = 43
            BibleChapterandVerseInfo.Bookchapter = 3
            BibleChapterandVerseInfo.Versenumber = 16
            SaveandLoad.SaveversonExit()
            End

        End Try

    End Sub

End Class
