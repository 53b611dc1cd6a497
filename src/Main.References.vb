' Fills the two side panels of the main window for the current verse. The first document,
' fdRef(0), lists cross-referenced verses read from an encrypted Jet database. The second,
' fdRef(1), shows the same verse in every installed translation. Book, chapter and verse pass
' between methods through the shared BibleChapterandVerseInfo state: Addreference takes the verse
' from a clicked link, and refrenceload takes all three from a cross-reference link and reloads
' the reading tab. Both paths rebuild the cross references and end in parallelVerse. Each
' cross-reference link carries its target in its Name, and each database file goes through
' EncryptFile.unlock once before it is opened and once after it is closed.
Imports Telerik.Windows.Controls
Imports System.Windows.Media
Imports System.IO.Compression
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media.Effects
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents

Imports System.Threading.Thread
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Media
Imports System.Printing
Imports System.Windows.Xps
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports System.EventArgs
Imports System.Linq
Imports System.Windows.Xps.Packaging
Imports ADODB

Partial Public Class Main
    Inherits System.Windows.Window

    ''' <summary>
    ''' Click handler for a verse link. The text after the first uppercase "V" in the link's Name
    ''' becomes the verse number, while book and chapter stay as they are in
    ''' BibleChapterandVerseInfo. It then lists the cross references, saves the place as recent,
    ''' fills the fast-access boxes and refreshes the translation comparison.
    ''' </summary>
    Public Sub Addreference(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' With On Error Resume Next, a failing step is skipped and the rest still runs, so the
        ' panel can be left partly filled. A missing database or a name without "V" are examples
        ' of such failures.
        On Error Resume Next
        Dim cn As ADODB.Connection
        Dim rs As ADODB.Recordset

        Dim link As Hyperlink = DirectCast(sender, Hyperlink)
        ' Cleared first so that each click replaces the list instead of appending to it.
        fdRef(0).Blocks.Clear()
        Dim ss As String = ""
        Dim DBpath As String = String.Empty
        Dim linkName As String = link.Name
        ' For example, a name "aV16" splits into {"a", "16"}, so vss(1) is "16".
        Dim vss() As String = linkName.Split(New Char() {"V"c})
        BibleChapterandVerseInfo.Versenumber = vss(1)

        cn = New ADODB.Connection
        rs = New ADODB.Recordset
        ss = String.Empty
        DBpath = String.Empty

        ' The matching call after cn.Close uses the same path, so the two calls bracket every use
        ' of the cross-reference file.
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(6) & "\CrossReference.crf")
        DBpath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(6) & "\CrossReference.crf"
        cn.Open(DBpath)
        ' Cross references are stored in one table per source book, so book 43 selects table
        ' "Book43".
        Dim crfbookno = "Book" & BibleChapterandVerseInfo.Booknumber
        ' Joins each cross-reference row to the text of its target verse in the Bible table,
        ' filters on the source verse and sorts by target. For example, book 43, chapter 3, verse
        ' 16 gives srcBook=43 And srcChapter=3 And srcVerse=16. Chapter and verse pass through
        ' CInt, so they enter the SQL as plain numbers.
        ss = " SELECT bible.book as book, bible.Chapter as chapter, bible.verse as verse, bible.scripture as scripture FROM  Bible Inner Join   " & crfbookno & "  On " _
        & "  bible.book = " & crfbookno & ".crfbook and  bible.chapter = " & crfbookno & ".crfchapter and " _
        & " bible.verse = " & crfbookno & ".crfverse where " & " ( srcBook =" & CInt(BibleChapterandVerseInfo.Booknumber) & ")" & " And " & "( srcChapter =" & _
         CInt(BibleChapterandVerseInfo.Bookchapter) & " ) " & " And " & "( srcVerse =" & CInt(vss(1)) & " )" & _
      " order by " & crfbookno & ".srcBook , " & crfbookno & ".srcChapter" & " , " & crfbookno & _
                    ".srcVerse, " & crfbookno & ".crfBook, " & crfbookno & ".crfChapter, " & crfbookno & ".crfVerse "
        ' A keyset cursor is needed because RecordCount is the loop bound below; a forward-only
        ' ADO cursor reports -1 there.
        rs.Open(ss, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Dim p1 As New Paragraph()
        p1.TextAlignment = TextAlignment.Center
        p1.Foreground = Brushes.Red
        p1.FontSize = 18

        p1.Inlines.Add(New Run(BibleChapterandVerseInfo.NameBook_Fa(CInt(BibleChapterandVerseInfo.Booknumber)) & " فصل " & BibleChapterandVerseInfo.Bookchapter & " آیه " & vss(1)))
        ' The panel header repeats the title so the tab shows which verse the list belongs to.
        rPan(0).Header = "آیات مرتبط به " & BibleChapterandVerseInfo.NameBook_Fa(CInt(BibleChapterandVerseInfo.Booknumber)) & " فصل " & BibleChapterandVerseInfo.Bookchapter & " آیه " & vss(1)
        fdRef(0).Blocks.Add(p1)
        ' With no matches, a "nothing found" message is added. The loop below then runs zero
        ' times, and an empty paragraph is still appended.
        If rs.RecordCount = 0 Then
            Dim p2 As New Paragraph()
            p2.TextAlignment = TextAlignment.Center
            p2.Foreground = Brushes.Red
            p2.FontSize = 28
            p2.Inlines.Add("هیچ آیه مرتبطی برای انتخاب شما پیدا نشد" & vbCrLf)
            fdRef(0).Blocks.Add(p2)
        End If

        ' All references share this one paragraph and are separated by LineBreaks.
        Dim p As New Paragraph()
        Dim i As Integer
        For i = 1 To rs.RecordCount
            Dim scripture As String = PersianChar.ChangeWord(rs.Fields("scripture").Value)
            Dim br As String = (BibleChapterandVerseInfo.NameBook_Fa(rs.Fields("Book").Value) & " " & CInt(rs.Fields("Chapter").Value) & " : " & CInt(rs.Fields("Verse").Value))
            Dim r As New Run(br)
            Dim hlink As New Hyperlink(r)
            hlink.Foreground = Brushes.DarkCyan
            hlink.FontWeight = System.Windows.FontWeight.FromOpenTypeWeight(99)
            ' The name encodes the target as "v<book>v<chapter>v<verse>", for example "v43v3v16",
            ' which refrenceload splits on lowercase "v". The book is trimmed, and chapter and
            ' verse go through CInt, so no spaces or padding reach the name.
            hlink.Name = "v" & Trim(rs.Fields("Book").Value) & "v" & CInt(rs.Fields("Chapter").Value) & "v" & CInt(rs.Fields("Verse").Value)
            AddHandler hlink.Click, AddressOf refrenceload
            p.Inlines.Add(hlink)
            p.Inlines.Add("   " & PersianChar.ChangeWord(scripture))
            p.FontSize = 20
            p.Inlines.Add(New LineBreak())
            ' The loop counts with i rather than testing EOF, so MoveNext is what advances to each
            ' next row.
            rs.MoveNext()
        Next
        fdRef(0).Blocks.Add(p)
        fdRef(0).Focus()
        rs.Close()
        cn.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(6) & "\CrossReference.crf")
        Dim p4 As New Paragraph()
        p4.TextAlignment = TextAlignment.Center
        p4.Foreground = Brushes.Navy
        p4.FontSize = 12
        p4.FlowDirection = System.Windows.FlowDirection.LeftToRight
        p4.FontFamily = New FontFamily("Arial")
        Dim r4 As New Run("Bible Cross References, Copyright © 2005 - 2013, All rights reserved www.brariren.org")
        Dim hlink4 As New Hyperlink(r4)
        hlink4.Foreground = Brushes.Navy
        hlink4.Name = "BrarirenSoftware"
        hlink4.TextDecorations = Nothing
        AddHandler hlink4.Click, AddressOf runhyperlink

        p4.Inlines.Add(hlink4)
        fdRef(0).Blocks.Add(p4)
        ' Keeps this place in the recent list.
        Global.Brariren.RecentBook.SaveRecent()
        ' The fast-access boxes mirror the position just shown, so typed navigation starts from
        ' it.
        FastAccessBook.Text = BibleChapterandVerseInfo.NameBook_Fa(CInt(BibleChapterandVerseInfo.Booknumber))
        FastAccessChapter.Text = BibleChapterandVerseInfo.Bookchapter
        FastAccessVerse.Text = BibleChapterandVerseInfo.Versenumber
        FastAccessChapter.Focus()
        ' Runs last, after Versenumber has been set from the link, so the comparison uses the same
        ' verse.
        parallelVerse()
    End Sub
    ''' <summary>
    ''' Adds one paragraph per translation entry that contains the current verse. A single
    ''' Connection object is opened and closed once for each database file in turn.
    ''' </summary>
    Public Sub parallelVerse()
        ' Declared outside the Try so the Catch can unlock the file the loop stopped on. As a Byte
        ' it holds 0 to 255.
        Dim index As Byte
        Dim cn As New ADODB.Connection
        Try
            fdRef(1).Blocks.Clear()
            Dim rs As New ADODB.Recordset
            Dim ss As String = String.Empty
            Dim DBpath As String = String.Empty
            Dim lowerBound As Integer = LBound(CheckFolderandFile.biblefilename)
            Dim upperBound As Integer = UBound(CheckFolderandFile.biblefilename)
            Dim p1 As Paragraph = New Paragraph()
            p1.TextAlignment = TextAlignment.Center
            p1.Foreground = Brushes.Red
            p1.FontSize = 18
            p1.Inlines.Add("مقایسه  " & BibleChapterandVerseInfo.NameBook_Fa(CInt(BibleChapterandVerseInfo.Booknumber)) & " فصل " & BibleChapterandVerseInfo.Bookchapter & " آیه " & _
                   BibleChapterandVerseInfo.Versenumber & " در تمامی ترجمه‌ها ")
            rPan(1).Header = "مقایسه  " & BibleChapterandVerseInfo.NameBook_Fa(CInt(BibleChapterandVerseInfo.Booknumber)) & " فصل " & BibleChapterandVerseInfo.Bookchapter & " آیه " & _
                   BibleChapterandVerseInfo.Versenumber & " در تمامی ترجمه‌ها "
            fdRef(1).Blocks.Add(p1)
            ' Walks the entries from the array's lower bound up to one less than its upper bound.
            For index = lowerBound To upperBound - 1
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(index).FileName)

                DBpath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(index).FileName
                cn.Open(DBpath)
                ' Filters on book, chapter and verse, so only that verse comes back; a translation
                ' without it adds no paragraph.
                ss = " SELECT * FROM  Bible where ( Book =" & CInt(BibleChapterandVerseInfo.Booknumber) & ")" & " And " & "( Chapter =" & CInt(BibleChapterandVerseInfo.Bookchapter) & " ) " & " And " & "( Verse =" & CInt(BibleChapterandVerseInfo.Versenumber) & " )" & _
                       " order by book , chapter , verse "
                rs.Open(ss, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                If rs.RecordCount <> 0 Then
                    Dim p As New Paragraph()
                    ' Entries marked "r" get a right-to-left paragraph and all others
                    ' left-to-right. Both put the translation's TabName in red first, then a
                    ' carriage return and the trimmed verse text.
                    If CheckFolderandFile.biblefilename(index).lan = "r" Then
                        Dim r As New Run(CheckFolderandFile.biblefilename(index).TabName)
                        p.FlowDirection = System.Windows.FlowDirection.RightToLeft
                        r.Foreground = Brushes.Red
                        p.Inlines.Add(r)
                        p.Inlines.Add(vbCr & Trim(PersianChar.ChangeWord(rs.Fields("scripture").Value)))
                    Else
                        Dim r As New Run(CheckFolderandFile.biblefilename(index).TabName)
                        p.FlowDirection = System.Windows.FlowDirection.LeftToRight
                        r.Foreground = Brushes.Red
                        p.Inlines.Add(r)
                        p.Inlines.Add(vbCr & Trim(PersianChar.ChangeWord(rs.Fields("scripture").Value)))
                    End If
                    p.LineHeight = 1


                    fdRef(1).Blocks.Add(p)
                    rs.MoveNext()

                End If
                ' Closed before the next iteration so the same Connection can open the next file.
                cn.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(index).FileName)
            Next

        Catch ex As Exception
            ' On any error the loop ends: the connection is closed only if it is still open, and
            ' the file at the current index gets its closing unlock call. Translations already
            ' added stay in the panel.
            If cn.State = ADODB.ObjectStateEnum.adStateOpen Then cn.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(index).FileName)
        End Try


    End Sub
    ''' <summary>
    ''' Builds the same cross-reference list as Addreference, but uses the Versenumber already in
    ''' shared state instead of reading a link. It neither saves the recent place nor updates the
    ''' fast-access boxes; refrenceload calls it after changing the position.
    ''' </summary>
    Public Sub Addreferenceforfiesttime()
        ' As in Addreference, failing steps are skipped and the remaining ones still run.
        On Error Resume Next
        fdRef(0).Blocks.Clear()
        Dim cn As New ADODB.Connection
        Dim rs As New ADODB.Recordset
        Dim ss As String = ""
        Dim DBpath As String = String.Empty


        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(6) & "\CrossReference.crf")
        DBpath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(6) & "\CrossReference.crf"
        cn.Open(DBpath)
        Dim crfbookno = "Book" & BibleChapterandVerseInfo.Booknumber
        ss = " SELECT bible.book as book, bible.Chapter as chapter, bible.verse as verse, bible.scripture as scripture FROM  Bible Inner Join   " & crfbookno & "  On " _
        & "  bible.book = " & crfbookno & ".crfbook and  bible.chapter = " & crfbookno & ".crfchapter and " _
        & " bible.verse = " & crfbookno & ".crfverse where " & " ( srcBook =" & CInt(BibleChapterandVerseInfo.Booknumber) & ")" & " And " & "( srcChapter =" & _
         CInt(BibleChapterandVerseInfo.Bookchapter) & " ) " & " And " & "( srcVerse =" & CInt(BibleChapterandVerseInfo.Versenumber) & " )" & _
      " order by " & crfbookno & ".srcBook , " & crfbookno & ".srcChapter" & " , " & crfbookno & _
                    ".srcVerse, " & crfbookno & ".crfBook, " & crfbookno & ".crfChapter, " & crfbookno & ".crfVerse "
        rs.Open(ss, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Dim p1 As New Paragraph()
        p1.TextAlignment = TextAlignment.Center
        p1.Foreground = Brushes.Red
        p1.FontSize = 18

        p1.Inlines.Add(New Run(BibleChapterandVerseInfo.NameBook_Fa(CInt(BibleChapterandVerseInfo.Booknumber)) & " فصل " & BibleChapterandVerseInfo.Bookchapter & " آیه " & BibleChapterandVerseInfo.Versenumber))
        rPan(0).Header = "آیات مرتبط به " & BibleChapterandVerseInfo.NameBook_Fa(CInt(BibleChapterandVerseInfo.Booknumber)) & " فصل " & BibleChapterandVerseInfo.Bookchapter & " آیه " & BibleChapterandVerseInfo.Versenumber
        fdRef(0).Blocks.Add(p1)
        If rs.RecordCount = 0 Then
            Dim p2 As New Paragraph()
            p2.TextAlignment = TextAlignment.Center
            p2.Foreground = Brushes.Red
            p2.FontSize = 28
            p2.Inlines.Add("هیچ آیه مرتبطی برای انتخاب شما پیدا نشد" & vbCrLf)
            fdRef(0).Blocks.Add(p2)
        End If

        Dim p As New Paragraph()
        Dim i As Integer
        ' Rows use the same text and link naming as Addreference, so a clicked reference can
        ' itself be followed again.
        For i = 1 To rs.RecordCount
            Dim scripture As String = PersianChar.ChangeWord(rs.Fields("scripture").Value)
            Dim br As String = (BibleChapterandVerseInfo.NameBook_Fa(rs.Fields("Book").Value) & " " & CInt(rs.Fields("Chapter").Value) & " : " & CInt(rs.Fields("Verse").Value))
            Dim r As New Run(br)
            Dim hlink As New Hyperlink(r)
            hlink.Foreground = Brushes.DarkCyan
            hlink.FontWeight = System.Windows.FontWeight.FromOpenTypeWeight(99)
            hlink.Name = "v" & Trim(rs.Fields("Book").Value) & "v" & CInt(rs.Fields("Chapter").Value) & "v" & CInt(rs.Fields("Verse").Value)
            AddHandler hlink.Click, AddressOf refrenceload
            p.Inlines.Add(hlink)
            p.Inlines.Add("   " & PersianChar.ChangeWord(scripture))
            p.FontSize = 20
            p.Inlines.Add(New LineBreak())
            rs.MoveNext()
        Next

        fdRef(0).Blocks.Add(p)
        fdRef(0).Focus()
        rs.Close()
        cn.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(6) & "\CrossReference.crf")


        Dim p4 As New Paragraph()
        p4.TextAlignment = TextAlignment.Center
        p4.Foreground = Brushes.Navy
        p4.FontSize = 12
        p4.FlowDirection = System.Windows.FlowDirection.LeftToRight
        p4.FontFamily = New FontFamily("Arial")
        Dim r4 As New Run("Bible Cross References, Copyright © 2005 - 2013, All rights reserved www.brariren.org")
        Dim hlink4 As New Hyperlink(r4)
        hlink4.Foreground = Brushes.Navy
        hlink4.Name = "BrarirenSoftware"
        hlink4.TextDecorations = Nothing

        AddHandler hlink4.Click, AddressOf runhyperlink

        p4.Inlines.Add(hlink4)
        fdRef(0).Blocks.Add(p4)
        ' Refreshes the comparison panel for the same verse.
        parallelVerse()

    End Sub

    ''' <summary>
    ''' Handles clicks on the cross-reference links built above. A name "v43v3v16" splits on "v"
    ''' into {"", "43", "3", "16"}, and the empty first element is why the indices start at 1.
    ''' </summary>
    Public Sub refrenceload(ByVal sender As Object, ByVal e As RoutedEventArgs)

        ' Any exception is caught and ignored, so the remaining steps are skipped without notice.
        Try
            Dim link As Hyperlink = DirectCast(sender, Hyperlink)
            Dim linkName As String = link.Name
            Dim vss() As String = linkName.Split(New Char() {"v"c})
            BibleChapterandVerseInfo.Booknumber = vss(1)
            BibleChapterandVerseInfo.Bookchapter = vss(2)
            BibleChapterandVerseInfo.Versenumber = vss(3)
            ' A result of 0 is treated as tab 1. Tab n always maps to document fd(n - 1), so index
            ' 0 is used in that case.
            Dim tabno As Byte = TabDocReader.giveTab()
            If tabno = 0 Then
                tabno = 1
            End If

            ' The verse is added to the tab's document before LoadMarkup runs for the same tab,
            ' book and chapter. Then the first block is set right-to-left; if the document has no
            ' block, that line throws into the empty Catch.
            AddVerse(fd(tabno - 1))
            LoadMarkup(CStr(tabno), CInt(BibleChapterandVerseInfo.Booknumber), CInt(BibleChapterandVerseInfo.Bookchapter))
            fd(tabno - 1).Blocks.FirstBlock.FlowDirection = System.Windows.FlowDirection.RightToLeft
            fd(tabno - 1).Focus()
            ' The recent list is saved and reloaded and the title refreshed before the side panels
            ' are rebuilt.
            Global.Brariren.RecentBook.SaveRecent()
            Loadrecent()
            titlebar()
            ' Rebuilds the cross references, and through them the translation comparison, for the
            ' position just set.
            Addreferenceforfiesttime()
            ' The parallel view is rebuilt only when its tab is selected, and it is cleared first
            ' so that showparallel fills an empty document.
            If ParallelCompare.IsSelected Then
                TextParallel.Blocks.Clear()
                showparallel()
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
