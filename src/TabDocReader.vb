' Shows one Bible chapter per tab inside a FlowDocumentReader, then fills two side panels:
' cross-references for a verse, and that verse in every translation. The Loaded and GotFocus
' handlers store the sender in the shared MainFlowDocReader. giveTab reads that reader's Name to
' get the tab number, and most code uses that number minus one as an array index. Generated
' hyperlinks carry chapter or verse numbers in their Name. Their Click handlers split those names,
' update the shared BibleChapterandVerseInfo position, and rebuild the views. Each database file
' gets an unlock call before its Jet connection opens and another after it closes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
''' <summary>
''' Reader for one tab. Its handlers and link callbacks share the static position in
''' BibleChapterandVerseInfo, so a click in one reader moves the current book, chapter and verse for
''' the whole class.
''' </summary>
Public Class TabDocReader
  Inherits FlowDocumentReader

  ''' <summary>
  ''' Holds the last value giveTab returned. It is shared by all instances and is set to 0 whenever
  ''' the name could not be parsed.
  ''' </summary>
  Public Shared tabcount As Byte
  ''' <summary>
  ''' Shared by every instance. Each GotFocus or Loaded event replaces it, so giveTab always reports
  ''' the tab of whichever reader fired last. Before either event, it is the fresh reader created
  ''' here.
  ''' </summary>
  Private Shared MainFlowDocReader As New FlowDocumentReader
  ''' <summary>
  ''' Character offsets for the selection LoadMarkup leaves behind. LoadMarkup sets them to zero
  ''' before it applies any overlay rows.
  ''' </summary>
  Public st As Integer
  Public en As Integer
  ''' <summary>
  ''' Counts the verse rows AddVerse has rendered. It is set back to 0 at the start of each AddVerse
  ''' call.
  ''' </summary>
  Dim vnumber As Byte

  ''' <summary>
  ''' Makes this reader the current one. It then forces the first block of the document for its tab
  ''' (index tab number minus one) to right-to-left.
  ''' </summary>
  Private Sub TabDocReader_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.GotFocus
    Dim Reader As FlowDocumentReader = CType(sender, FlowDocumentReader)
    MainFlowDocReader = Reader
    giveTab()
    Dim tabnumberget As Byte = giveTab()
    fd(tabnumberget - 1).Blocks.FirstBlock.FlowDirection = Windows.FlowDirection.RightToLeft
  End Sub

  ''' <summary>
  ''' On first load, renders the current chapter for this tab through winmain, reapplies saved
  ''' markup, and focuses the reader. If any step throws, the catch block repeats the same steps
  ''' with the position fixed at book 43, chapter 3, verse 16.
  ''' </summary>
  Private Sub TabDocReader_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
    Try
      Dim Reader As FlowDocumentReader = CType(sender, FlowDocumentReader)
      MainFlowDocReader = Reader

      ' Must come after MainFlowDocReader is assigned, because giveTab reads that field's Name and
      ' not this instance's.
      Dim tabnumberget As Byte = giveTab()
      winmain.AddVerse(fd(tabnumberget - 1))
      winmain.LoadMarkup(tabnumberget, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter)
      Reader.Focus()
    Catch ex As Exception
      Dim Reader As FlowDocumentReader = CType(sender, FlowDocumentReader)
      MainFlowDocReader = Reader
      Dim tabnumberget As Byte = giveTab()
      winmain.AddVerse(fd(tabnumberget - 1))
      BibleChapterandVerseInfo.Booknumber = 43
      BibleChapterandVerseInfo.Bookchapter = 3
      BibleChapterandVerseInfo.Versenumber = 16
      winmain.LoadMarkup(tabnumberget, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter)
      Reader.Focus()
    End Try
  End Sub

  ''' <summary>
  ''' Takes the text after the first underscore in the current reader's Name as the tab number. For
  ''' example, "Reader_3" splits into {"Reader", "3"} and returns 3. With no underscore, a
  ''' non-numeric part, or a value above 255 (which overflows Byte), the failing assignment is
  ''' skipped and the function returns its default of 0. That 0 is also copied into tabcount.
  ''' </summary>
  Public Shared Function giveTab() As Byte
    On Error Resume Next
    Dim tabname As String = MainFlowDocReader.Name
    Dim parts() As String = tabname.Split("_"c)
    giveTab = CInt(parts(1))
    tabcount = giveTab
  End Function

  ''' <summary>
  ''' Reapplies saved formatting for one tab, book and chapter. Each Overlay row gives a character
  ''' range (st, en) and an action name. The range is turned into TextPointers with GetPoint,
  ''' selected in the reader, and styled. With On Error Resume Next, a failing step is skipped and
  ''' the rest still run.
  ''' </summary>
  Public Sub LoadMarkup(sender As Object, tabNumber As String, Book As Integer, chapter As Integer)
    On Error Resume Next
    st = 0
    en = 0
    Dim Reader As FlowDocumentReader = CType(sender, FlowDocumentReader)
    Dim cn As New ADODB.Connection
    Dim rs As New ADODB.Recordset
    Dim sql As String = String.Empty
    Dim conStr As String = String.Empty
    ' unlock is called on markup.dat before the connection string is built from the same path, and
    ' called again after the connection closes.
    unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(1) & "\markup.dat")
    conStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(1) & "\markup.dat"
    cn.Open(conStr)

    ' Val turns the string tab number into a number: "3" gives 3, and text that does not start
    ' with digits gives 0.
    sql = " SELECT * FROM  Overlay where ( translatetab =" & Val(tabNumber) & ") And ( book =" & Book & ") And ( chapter =" & chapter & ")"
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
    End With

    For i = 1 To rs.RecordCount
      Dim MyTextSelection = Reader.Selection
      Dim contentStart = Reader.Document.ContentStart
      ' Both ends of the stored range shift down by 2 before counting. For st = 10 and en = 15,
      ' the start is GetPoint(start, 8) and charcount = 5, so the end is GetPoint(start, 13).
      Dim MyTextPointer1 = GetPoint(contentStart, rs.Fields("st").Value - 2)
      Dim charcount As Integer = rs.Fields("en").Value - rs.Fields("st").Value
      Dim MyTextPointer2 = GetPoint(contentStart, ((rs.Fields("st").Value - 2) + charcount))
      ' The reader's own selection is the tool used for styling, so each row's formatting is
      ' written into the document itself and not into a copy.
      MyTextSelection.Select(MyTextPointer1, MyTextPointer2)
      ' Only the eight action names below are handled. Any other value selects the range but
      ' applies nothing.
      Select Case rs.Fields("action").Value
        Case "Bold"
          MyTextSelection.ApplyPropertyValue(System.Windows.Documents.TextElement.FontWeightProperty,
                                                         FontWeights.Bold)
        Case "Italic"
          MyTextSelection.ApplyPropertyValue(System.Windows.Documents.TextElement.FontStyleProperty,
                                               FontStyles.Italic)
        Case "Underline"
          MyTextSelection.ApplyPropertyValue(System.Windows.Documents.Inline.TextDecorationsProperty,
                                                          TextDecorations.Underline)
        Case "Strikethrough"
          MyTextSelection.ApplyPropertyValue(System.Windows.Documents.Inline.TextDecorationsProperty,
              TextDecorations.Strikethrough)
        Case "Subscript"
          MyTextSelection.ApplyPropertyValue(System.Windows.Documents.Inline.BaselineAlignmentProperty,
                                               System.Windows.BaselineAlignment.Subscript)
        Case "Superscript"
          MyTextSelection.ApplyPropertyValue(System.Windows.Documents.Inline.BaselineAlignmentProperty,
                                                   System.Windows.BaselineAlignment.Superscript)
        Case "Background"
          MyTextSelection.ApplyPropertyValue(System.Windows.Documents.TextElement.BackgroundProperty,
                                                                 New SolidColorBrush(System.Windows.Media.Colors.Yellow))
        Case "Foreground"
          MyTextSelection.ApplyPropertyValue(System.Windows.Documents.TextElement.ForegroundProperty,
                                               System.Windows.Media.Brushes.Red)
      End Select

      rs.MoveNext()
    Next
    ' st and en are still 0 here, so the selection collapses to an empty range at the start of the
    ' content. This drops the highlight left by the last overlay row.
    Dim MyTextSelectionnewfont = Reader.Selection
    Dim contentStartNewFont = Reader.Document.ContentStart
    Dim MyTextPointerst = GetPoint(contentStartNewFont, st)
    Dim countcharnonbold As Integer = en - st
    Dim MyTextPointeren = GetPoint(contentStartNewFont, st + countcharnonbold)
    MyTextSelectionnewfont.Select(MyTextPointerst, MyTextPointeren)
    rs.Close()
    cn.Close()
    unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(1) & "\markup.dat")
  End Sub
  ''' <summary>
  ''' Walks forward one symbol at a time. The counter only rises when the position behind the
  ''' pointer is text or the very start of the content, so element start and end tags do not count
  ''' toward x. x = 0 returns start unchanged.
  ''' </summary>
  Public Function GetPoint(start As TextPointer, x As Integer) As TextPointer
    Dim count As Integer = 0
    Dim returnPosition As TextPointer = start
    While count < x
      If returnPosition.GetPointerContext(LogicalDirection.Backward) = TextPointerContext.Text _
         Or returnPosition.GetPointerContext(LogicalDirection.Backward) = TextPointerContext.None Then
        count = count + 1
      End If
      ' GetPositionAtOffset returns Nothing past the end of the content. When x is larger than the
      ' document's text, the last reachable position is returned.
      If returnPosition.GetPositionAtOffset(1, LogicalDirection.Forward) Is Nothing Then
        Return returnPosition
      End If
      returnPosition = returnPosition.GetPositionAtOffset(1, LogicalDirection.Forward)
    End While
    Return returnPosition
  End Function
  ''' <summary>
  ''' Handles Ctrl+C when the key is released. It puts the selected text on the clipboard with a
  ''' fixed trailer: a separator line, a label with the current translation's TabName, and a website
  ''' line. Any exception is swallowed.
  ''' </summary>
  Private Sub TabDocReader_PreviewKeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.PreviewKeyUp
    Try
      Dim myflowdocumentreader As FlowDocumentReader = CType(sender, FlowDocumentReader)

      Dim IsControl As Boolean = (e.Key = Key.C) AndAlso ((Keyboard.[Modifiers] And ModifierKeys.Control) = ModifierKeys.Control)

      If IsControl Then
        Dim Gettab As Byte = giveTab()
        ' Tab 0 (name not parsed) and tab 1 both map to translation index 0. Tab n maps to index
        ' n-1.
        If Gettab = 0 Then Gettab = 0 Else Gettab = Gettab - 1
        Dim st As TextPointer = myflowdocumentreader.Selection.Start
        Dim [end] As TextPointer = myflowdocumentreader.Selection.[End]
        Dim textRange As New TextRange(st, [end])

        Using ms As New System.IO.MemoryStream()
          textRange.Save(ms, DataFormats.Text)
          ' An empty selection shows a right-to-left message box instead of copying. SetText in
          ' the other branch overwrites whatever the clipboard held.
          If textRange.Text.Length = 0 Then
            MsgBox("لطفا بخشی از متن را انتخاب کنید.", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار کتاب مقدس")
          Else
            Dim _text = textRange.Text & Chr(13) & " ---- " & Chr(13) & " نرم‌افزار کتاب مقدس  -  ترجمه " & biblefilename(Gettab).TabName & Chr(13) & "http://www.bibleapp.example"
            System.Windows.Clipboard.SetText(_text)
          End If
        End Using
      End If
    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Marking the preview event handled stops the right-button-up from reaching the reader. This
  ''' keeps the context menu from opening.
  ''' </summary>
  Private Sub TabDocReader_PreviewMouseRightButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonUp
    DisableContextMenu(sender, e)
  End Sub
  Private Sub DisableContextMenu(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
    e.Handled = True
  End Sub
  Public Sub AddVerse(sender As Object)
    On Error Resume Next
    vnumber = 0
    Dim cn As New ADODB.Connection
    Dim rs As New ADODB.Recordset
    Dim sql As String = String.Empty
    Dim conStr As String = String.Empty
    Dim flowdoc As FlowDocument = CType(sender, FlowDocument)
    Dim tabname As String = flowdoc.Name
    Dim numbertab As Byte
    ' For "Doc_3", numbertab becomes 3 and then 2. For "Doc_0", 0 - 1 overflows Byte, the line is
    ' skipped, and numbertab stays 0.
    numbertab = flowdoc.Name.Split("_")(1)
    numbertab = numbertab - 1
    ' From here until the first Blocks.Add below, FirstBlock is Nothing. After that, it is the top
    ' chapter-link paragraph.
    flowdoc.Blocks.Clear()
    Dim strCopyrightMessage As String = Nothing
    Dim lnskCopyright As String = Nothing

    unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(numbertab).FileName)
    conStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(numbertab).FileName
    cn.Open(conStr)

    sql = " SELECT * FROM  Bible where ( Book =" & Val(BibleChapterandVerseInfo.Booknumber) & ") And ( Chapter =" & Val(BibleChapterandVerseInfo.Bookchapter) & " ) order by book , chapter , verse "
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

    End With
    Dim retrievedData As String = ""

    Dim BibleChapterLink As New Paragraph
    Dim LinkChapter As Byte
    ' A lan value of "r" marks a right-to-left translation. It sets the direction of the chapter
    ' links and the heading, and decides whether verse text goes through ChangeWord.
    If biblefilename(numbertab).lan = "r" Then
      BibleChapterLink.FlowDirection = FlowDirection.RightToLeft
      flowdoc.Blocks.FirstBlock.FlowDirection = Windows.FlowDirection.RightToLeft
    Else
      BibleChapterLink.FlowDirection = FlowDirection.LeftToRight
      flowdoc.Blocks.FirstBlock.FlowDirection = Windows.FlowDirection.LeftToRight
    End If
    ' One link per chapter of the book. Str puts a leading space on positive numbers and Trim
    ' removes it, so chapter 12 gets the Name "V12" and the text " 12 ".
    For LinkChapter = 1 To ChapterCount(BibleChapterandVerseInfo.Booknumber)
      Dim NumberChapter As New Run(Str(LinkChapter) & " ")
      Dim ChapterLink As New Hyperlink(NumberChapter)
      ChapterLink.Name = Trim("V" & Trim(Str(LinkChapter)))
      ' The current chapter is drawn white on black and larger. All other chapters are red on
      ' white.
      If LinkChapter = BibleChapterandVerseInfo.Bookchapter Then
        ChapterLink.Foreground = Brushes.White
        ChapterLink.Background = Brushes.Black
        ChapterLink.FontSize = "14"
        ChapterLink.FlowDirection = FlowDirection.LeftToRight
      Else
        ChapterLink.Foreground = Brushes.Red
        ChapterLink.Background = Brushes.White
        ChapterLink.FlowDirection = FlowDirection.LeftToRight
        ChapterLink.FontSize = "12"
      End If
      ChapterLink.ToolTip = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & Str(LinkChapter)
      ChapterLink.TextDecorations = Nothing
      ' loadtopbottom reads the number after "V" in the link's Name as the new chapter.
      AddHandler ChapterLink.Click, AddressOf loadtopbottom
      BibleChapterLink.Inlines.Add(ChapterLink)
    Next LinkChapter
    BibleChapterLink.LineHeight = 1

    Dim paraBook As Paragraph
    paraBook = New Paragraph
    paraBook.TextAlignment = TextAlignment.Center
    paraBook.Foreground = Brushes.LightSkyBlue
    paraBook.FontSize = "18"
    paraBook.FontWeight = FontWeights.Bold
    If biblefilename(numbertab).lan = "r" Then
      paraBook.FlowDirection = FlowDirection.RightToLeft
      paraBook.Inlines.Add(vbNewLine & BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " فصل " & BibleChapterandVerseInfo.Bookchapter & vbNewLine)
      BibleChapterLink.FlowDirection = FlowDirection.RightToLeft
      flowdoc.Blocks.FirstBlock.FlowDirection = Windows.FlowDirection.RightToLeft
    Else
      paraBook.FlowDirection = FlowDirection.LeftToRight
      paraBook.Inlines.Add(vbNewLine & BibleChapterandVerseInfo.NameBook_EN(BibleChapterandVerseInfo.Booknumber) & " Chapter " & BibleChapterandVerseInfo.Bookchapter & vbNewLine)
      BibleChapterLink.FlowDirection = FlowDirection.LeftToRight
      flowdoc.FlowDirection = FlowDirection.LeftToRight
    End If
    flowdoc.Blocks.FirstBlock.FlowDirection = Windows.FlowDirection.LeftToRight
    flowdoc.Blocks.Add(BibleChapterLink)
    flowdoc.Blocks.Add(paraBook)
    Dim paraScripture As Paragraph
    paraScripture = New Paragraph

    Dim textBox1 As New TextBox
    retrievedData = ""
    ' Adds one group of inlines per row, in verse order: an optional subject heading, a
    ' verse-number link, an optional Verse2 link, and the verse text.
    For i = 1 To rs.RecordCount

      vnumber = vnumber + 1
      If rs.Fields("Subject").Value.ToString = vbNullString Then

      Else
        ' retrievedData at this point holds whatever the previous iteration last stored in it. A
        ' heading is added only when that value differs from the row's Subject.
        If retrievedData <> rs.Fields("subject").Value.ToString Then
          retrievedData = Trim(rs.Fields("subject").Value)
          ' Visual Basic strings have no escape sequences. This replaces the two characters
          ' backslash and n, not a newline.
          retrievedData = Replace$(retrievedData, "\n", " ")
          Dim subjectRun As New Run(vbCrLf & retrievedData & vbCrLf)
          subjectRun.Foreground = Brushes.Blue
          subjectRun.FontSize = "18"
          subjectRun.FontWeight = FontWeights.Bold
          paraScripture.Inlines.Add(subjectRun)

        End If
      End If
      ' Each verse link is named "V" plus the verse, for example "V5". On click, Addreference and
      ' then parallelVerse run, in the order they were added, and both parse the number after "V".
      Dim R As New Run(Str(rs.Fields("Verse").Value))
      Dim l2 As New Hyperlink(R)
      l2.Foreground = Brushes.Red

      l2.Name = Trim("V" & Trim(rs.Fields("Verse").Value.ToString))
      AddHandler l2.Click, AddressOf Addreference
      AddHandler l2.Click, AddressOf parallelVerse
      paraScripture.Inlines.Add(l2)

      If Len(rs.Fields("Verse2").Value.ToString) = 0 Then
      Else
        Dim R2 As New Run(rs.Fields("Verse2").Value)
        R2.Foreground = Brushes.Red
        Dim Lnk As New Hyperlink(R2)
        Lnk.Foreground = Brushes.Red
        ' A Verse2 value such as "12 - 14" loses its spaces ("12-14") and keeps the part before
        ' the dash, so the link Name is "V12".
        Dim verse2trim1 As String = Replace$(rs.Fields("Verse2").Value.ToString, " ", "")
        verse2trim1 = Split(verse2trim1, "-")(0)
        Lnk.Name = Trim("V" & Trim(verse2trim1))
        paraScripture.Inlines.Add(Lnk)
        AddHandler Lnk.Click, AddressOf Addreference
        AddHandler Lnk.Click, AddressOf parallelVerse
      End If

      If biblefilename(numbertab).lan = "r" Then
        retrievedData = ChangeWord(rs.Fields("scripture").Value) & vbCrLf
      Else
        retrievedData = rs.Fields("scripture").Value + vbCrLf
      End If

      ' Trim$ removes only spaces. The vbCrLf added above survives and ends each verse's line.
      Dim R3 As New Run("   " & Trim$(retrievedData))
      paraScripture.Inlines.Add(R3)
      rs.MoveNext()
    Next

    ' When the query returns no rows, the scripture paragraph carries a large centered red notice
    ' instead of verses.
    If rs.RecordCount = 0 Then
      paraScripture.TextAlignment = TextAlignment.Center
      paraScripture.Foreground = Brushes.Red
      paraScripture.FontSize = 28
      paraScripture.FontFamily = New FontFamily("B Nazanin")
      Select Case BibleChapterandVerseInfo.Booknumber
        Case Is <= 39
          paraScripture.Inlines.Add("متن مورد نظر اين كتاب، در اين ترجمه يافت نشد" & vbCrLf)
        Case Is >= 40
          paraScripture.Inlines.Add("متن مورد نظر اين كتاب، در اين ترجمه يافت نشد" & vbCrLf)
      End Select
    End If

    flowdoc.Blocks.Add(paraScripture)
    rs.Close()
    cn.Close()
    ' unlock runs again on the translation file after its recordset and connection close.
    unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(numbertab).FileName)

    Dim linkparaCopyright As New Paragraph
    linkparaCopyright.TextAlignment = TextAlignment.Center
    linkparaCopyright.Foreground = Brushes.Navy
    linkparaCopyright.FontSize = 12
    linkparaCopyright.FlowDirection = FlowDirection.LeftToRight
    linkparaCopyright.FontFamily = New FontFamily("Arial")
    Select Case biblefilename(numbertab).TabName
      Case "قدیم"
        strCopyrightMessage = "The Holy Bible in Persian (Standard Version), Copyright © 2012 by Elam Ministries. (سازمان ايلام)" & vbCrLf
        lnskCopyright = "Elam"
      Case "مژده"
        strCopyrightMessage = "The Holy Bible: Today's Persian Version (TPV), Copyright © 2012 United Bible Societies. (انجمن‌هاي متحد كتاب مقدس)" & vbCrLf
        lnskCopyright = "Anjoman"
      Case "دری"
        strCopyrightMessage = "The Dari Bible / Afghan Dari Contemporary Translation (DBA), Copyright © 2012 United Bible Societies. (انجمن‌هاي متحد كتاب مقدس)" & vbCrLf
        lnskCopyright = "Anjoman"
      Case "استاندارد جديد"
        strCopyrightMessage = "The New Standard Version in Persian Translation (NSVP), Copyright © 2012 Kanoneketab. (كانون كتاب مقدس)" & vbCrLf
        lnskCopyright = "Kanoneketab"
      Case "هزاره‌نو"
        strCopyrightMessage = "The New Millennium Version (NMV), Copyright © 2012 by Elam Ministries. (سازمان ايلام)" & vbCrLf
        lnskCopyright = "Elam"
      Case "تفسیری"
        strCopyrightMessage = "The Persian Living Bible (Contemporary Version), Copyright © 2012 Biblica. (انجمن بین‌المللی کتاب مقدس)" & vbCrLf
        lnskCopyright = "Biblica"
    End Select

    Dim BrarirenBible As New Run(strCopyrightMessage)
    Dim lnkBrarirenBible As New Hyperlink(BrarirenBible)
    lnkBrarirenBible.Foreground = Brushes.Navy
    lnkBrarirenBible.Name = Trim(lnskCopyright)
    AddHandler lnkBrarirenBible.Click, AddressOf runhyperlink
    lnkBrarirenBible.TextDecorations = Nothing
    linkparaCopyright.Inlines.Add(lnkBrarirenBible)

    flowdoc.Blocks.Add(linkparaCopyright)

    ' Second chapter-link row below the text. It uses the same names, colors and handler as the
    ' top row.
    Dim BibleChapterLink2 As New Paragraph
    For LinkChapter = 1 To ChapterCount(BibleChapterandVerseInfo.Booknumber)
      Dim NumberChapter As New Run(Str(LinkChapter) & " ")
      Dim ChapterLink As New Hyperlink(NumberChapter)
      ChapterLink.Foreground = Brushes.DarkRed
      ChapterLink.Name = Trim("V" & Trim(Str(LinkChapter)))
      If LinkChapter = BibleChapterandVerseInfo.Bookchapter Then
        ChapterLink.Foreground = Brushes.White
        ChapterLink.Background = Brushes.Black
        ChapterLink.FontSize = "14"
      Else
        ChapterLink.Foreground = Brushes.Red
        ChapterLink.Background = Brushes.White
        ChapterLink.FontSize = "12"
      End If
      ChapterLink.ToolTip = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & Str(LinkChapter)
      ChapterLink.TextDecorations = Nothing
      AddHandler ChapterLink.Click, AddressOf loadtopbottom
      ' When the ParallelCompare tab is selected, the parallel text is cleared so it does not show
      ' a chapter other than the one just loaded.
      If winmain.ParallelCompare.IsSelected = True Then
        winmain.TextParallel.Blocks.Clear()
      End If
      BibleChapterLink2.Inlines.Add(ChapterLink)
    Next LinkChapter
    BibleChapterLink2.LineHeight = 1
    flowdoc.Blocks.Add(BibleChapterLink2)

    ' The last direction setting wins. The top chapter-link paragraph ends up right-to-left
    ' whatever the translation's direction.
    flowdoc.Blocks.FirstBlock.FlowDirection = Windows.FlowDirection.RightToLeft
    ' The note box is refilled from LoadNote. loadtopbottom later reads it back to decide whether
    ' to save or delete the note.
    txtNote.Text = LoadNote()

    winmain.FastAccessBook.Text = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber)
    winmain.FastAccessChapter.Text = BibleChapterandVerseInfo.Bookchapter
    winmain.FastAccessVerse.Text = BibleChapterandVerseInfo.Versenumber
    winmain.FastAccessChapter.Focus()
  End Sub

  ''' <summary>
  ''' The link Name selects the page to open. BrarirenSoftware and Elam each open two pages. Launch
  ''' errors are ignored.
  ''' </summary>
  Public Sub runhyperlink(sender As Object, e As System.Windows.RoutedEventArgs)
    On Error Resume Next
    Dim link As Hyperlink = CType(sender, Hyperlink)
    Dim linkname As String = link.Name
    Dim _URL As String = Nothing
    Select Case linkname
      Case "BrarirenSoftware"
        _URL = "http://www.bibleapp.example"
        ' Each address is passed to explorer.exe as an argument. Because of On Error Resume Next,
        ' a failed first launch does not stop the second one.
        System.Diagnostics.Process.Start("explorer.exe", _URL)
        _URL = "http://www.bibleapp-mirror.example"
        System.Diagnostics.Process.Start("explorer.exe", _URL)
      Case "Elam"
        _URL = "http://www.Elam.com"
        System.Diagnostics.Process.Start("explorer.exe", _URL)
        _URL = "http://www.Kalameh.com"
        System.Diagnostics.Process.Start("explorer.exe", _URL)
      Case "Anjoman"
        _URL = "http://www.unitedbiblesocieties.org/"
        System.Diagnostics.Process.Start("explorer.exe", _URL)
      Case "Biblica"
        _URL = "http://www.biblica.com/"
        System.Diagnostics.Process.Start("explorer.exe", _URL)
      Case "Kanoneketab"
        _URL = "http://kanoneketab.com/"
        System.Diagnostics.Process.Start("explorer.exe", _URL)
    End Select
  End Sub

  ''' <summary>
  ''' Handles a verse-number click. It takes the verse from the link Name and stores it as the
  ''' current verse. It then fills the first reference panel with the cross-referenced verses found
  ''' in CrossReference.crf, and updates the recent list and fast-access fields.
  ''' </summary>
  Public Sub Addreference(sender As Object, e As System.Windows.RoutedEventArgs)
    Try
      Dim link As Hyperlink = CType(sender, Hyperlink)
      fdRef(0).Blocks.Clear()
      Dim linkname As String = link.Name
      ' Splitting "V12" on 'V' gives {"", "12"}, so element 1 is the verse number.
      Dim nameParts() As String = linkname.Split("V")
      BibleChapterandVerseInfo.Versenumber = nameParts(1)

      Dim cn As New ADODB.Connection
      Dim rs As New ADODB.Recordset
      Dim sql As String = String.Empty
      Dim conStr As String = String.Empty
      Dim tbname As String = Nothing
      unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(6) & "\CrossReference.crf")
      conStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(6) & "\CrossReference.crf"
      cn.Open(conStr)

      ' Each source book has its own table. For book 19 the query joins Bible with "Book19" on the
      ' crf columns and filters on the src columns.
      tbname = "Book" & CInt(BibleChapterandVerseInfo.Booknumber)

      sql = _
      " SELECT bible.book as book, " & _
      "bible.chapter as chapter, " & _
      "bible.verse as verse, " & _
      "bible.scripture as scripture " & _
      "FROM  Bible Inner Join   " & tbname & "  On   " & _
                                        "bible.book = " & tbname & ".crfbook and  bible.chapter = " & tbname & ".crfchapter and  bible.verse = " & tbname & ".crfverse " & _
     "where  ( srcBook =" & CInt(BibleChapterandVerseInfo.Booknumber) & ") And ( srcChapter =" & CInt(BibleChapterandVerseInfo.Bookchapter) & " )  And ( srcVerse =" & CInt(nameParts(1)) & " ) " & _
     "order by " & tbname & ".srcBook , " & tbname & ".srcChapter , " & tbname & ".srcVerse, " & tbname & ".crfBook, " & tbname & ".crfChapter, " & tbname & ".crfVerse "

      With rs
        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
      End With
      Dim paraBook As New Paragraph
      paraBook.TextAlignment = TextAlignment.Center
      paraBook.Foreground = Brushes.Red
      paraBook.FontSize = "18"
      paraBook.Inlines.Add(BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & BibleChapterandVerseInfo.Bookchapter & " " & "آیه" & " " & nameParts(1))
      rPan(0).Header = "آیات مرتبط به " & BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & BibleChapterandVerseInfo.Bookchapter & " " & "آیه" & " " & nameParts(1)
      fdRef(0).Blocks.Add(paraBook)

      ' When there are no matches, a notice follows the heading and the loop below adds nothing.
      If rs.RecordCount = 0 Then
        Dim paraBook1 As New Paragraph
        paraBook1.TextAlignment = TextAlignment.Center
        paraBook1.Foreground = Brushes.Red
        paraBook1.FontSize = 28
        paraBook1.Inlines.Add("هیچ آیه مرتبطی برای انتخاب شما پیدا نشد" & vbCrLf)
        fdRef(0).Blocks.Add(paraBook1)
      End If
      Dim BibleChapterLink As New Paragraph
      For i = 1 To rs.RecordCount
        Dim strr As String = NameBook_Fa(rs.Fields("Book").Value) & " " & CInt((rs.Fields("Chapter").Value)) & " : " & CInt((rs.Fields("Verse").Value))
        Dim R As New Run(strr)

        Dim l2 As New Hyperlink(R)
        l2.Foreground = Brushes.DarkCyan
        ' Weight 99 on the OpenType scale of 1 to 999, one step lighter than Thin (100).
        l2.FontWeight = System.Windows.FontWeight.FromOpenTypeWeight(99)
        ' Encodes the target as lowercase-v separated fields. Book 40, chapter 5, verse 9 gives
        ' "v40v5v9", which refrenceload splits on 'v'.
        l2.Name = (Trim("v") & Trim(rs.Fields("Book").Value) & "v" & CInt((rs.Fields("Chapter").Value)) & "v" & CInt((rs.Fields("Verse").Value)))
        AddHandler l2.Click, AddressOf refrenceload
        BibleChapterLink.Inlines.Add(l2)
        BibleChapterLink.Inlines.Add("   " & ChangeWord(rs.Fields("scripture").Value))
        BibleChapterLink.FontSize = 20
        BibleChapterLink.Inlines.Add(New Windows.Documents.LineBreak)
        rs.MoveNext()
      Next

      fdRef(0).Blocks.Add(BibleChapterLink)
      fdRef(0).Focus()
      rs.Close()
      cn.Close()
      unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(6) & "\CrossReference.crf")

      Dim linkparaCopyright As New Paragraph
      linkparaCopyright.TextAlignment = TextAlignment.Center
      linkparaCopyright.Foreground = Brushes.Navy
      linkparaCopyright.FontSize = 12
      linkparaCopyright.FlowDirection = FlowDirection.LeftToRight
      linkparaCopyright.FontFamily = New FontFamily("Arial")
      Dim BrarirenBible As New Run("Bible Cross References, Copyright © 2005 - 2013, All rights reserved www.bibleapp.example")
      Dim lnkBrarirenBible As New Hyperlink(BrarirenBible)
      lnkBrarirenBible.Foreground = Brushes.Navy
      lnkBrarirenBible.Name = Trim("BrarirenSoftware")
      lnkBrarirenBible.TextDecorations = Nothing
      AddHandler lnkBrarirenBible.Click, AddressOf runhyperlink
      linkparaCopyright.Inlines.Add(lnkBrarirenBible)
      fdRef(0).Blocks.Add(linkparaCopyright)
      RecentBook.SaveRecent()

      winmain.FastAccessBook.Text = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber)
      winmain.FastAccessChapter.Text = BibleChapterandVerseInfo.Bookchapter
      winmain.FastAccessVerse.Text = BibleChapterandVerseInfo.Versenumber
      winmain.FastAccessChapter.Focus()

    Catch ex As Exception
      ' On any failure the cross-reference file is unlocked. Blocks already added to the panel
      ' stay there.
      unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(6) & "\CrossReference.crf")
    End Try
  End Sub

  ''' <summary>
  ''' Handles a verse-number click. It shows the clicked verse from each translation in the second
  ''' reference panel, one paragraph per translation: the name in red, then the text on the next
  ''' line. Translations with no row for that verse are skipped.
  ''' </summary>
  Public Sub parallelVerse(sender As Object, e As System.Windows.RoutedEventArgs)
    Dim a As Byte
    Try
      Dim Link As Hyperlink = CType(sender, Hyperlink)
      Dim namelink As String = Link.Name
      Dim nameParts() As String = namelink.Split("V")
      BibleChapterandVerseInfo.Versenumber = nameParts(1)
      Dim cn As New ADODB.Connection
      Dim rs As New ADODB.Recordset
      Dim sql As String = String.Empty
      Dim conStr As String = String.Empty

      Dim firstIndex As Integer
      ' The loop covers indices from LBound up to UBound - 1. With bounds 0 to 6, translations 0
      ' through 5 are queried.
      firstIndex = LBound(biblefilename)
      Dim limit As Integer
      limit = UBound(biblefilename)

      fdRef(1).Blocks.Clear()

      Dim paraBook As New Paragraph
      paraBook.TextAlignment = TextAlignment.Center
      paraBook.Foreground = Brushes.Red
      paraBook.FontSize = "18"
      paraBook.Inlines.Add("مقایسه " & " " & BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & BibleChapterandVerseInfo.Bookchapter & " " & "آیه" & " " & BibleChapterandVerseInfo.Versenumber & " " & "در تمامی ترجمه‌ها" & " ")
      rPan(1).Header = "مقایسه " & " " & BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & BibleChapterandVerseInfo.Bookchapter & " " & "آیه" & " " & BibleChapterandVerseInfo.Versenumber & " " & "در تمامی ترجمه‌ها" & " "
      fdRef(1).Blocks.Add(paraBook)

      For a = firstIndex To (limit - 1)
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(a).FileName)
        conStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(a).FileName
        ' A single Connection is reused. It is opened for each translation file and closed before
        ' the next one.
        cn.Open(conStr)
        sql = " SELECT * FROM  Bible where ( Book =" & Val(BibleChapterandVerseInfo.Booknumber) & ") And ( Chapter =" & Val(BibleChapterandVerseInfo.Bookchapter) & " )  And ( Verse =" & Val(BibleChapterandVerseInfo.Versenumber) & " ) " & _
                  "order by book , chapter , verse "

        With rs
          .Open(sql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End With
        Dim textBox1 As New TextBox
        If rs.RecordCount = 0 Then
        Else
          Dim paragrraph As New Paragraph
          If biblefilename(a).lan = "r" Then
            Dim translationNameRun As New Run(biblefilename(a).TabName)
            paragrraph.FlowDirection = FlowDirection.RightToLeft
            translationNameRun.Foreground = Brushes.Red
            paragrraph.Inlines.Add(translationNameRun)
            paragrraph.Inlines.Add(vbCr & Trim(ChangeWord(rs.Fields("scripture").Value)))
          Else
            Dim translationNameRun As New Run(biblefilename(a).TabName)
            paragrraph.FlowDirection = FlowDirection.LeftToRight
            translationNameRun.Foreground = Brushes.Red
            paragrraph.Inlines.Add(translationNameRun)
            paragrraph.Inlines.Add(vbCr & Trim(ChangeWord(rs.Fields("scripture").Value)))
          End If
          paragrraph.LineHeight = 1
          fdRef(1).Blocks.Add(paragrraph)
          rs.MoveNext()

        End If
        cn.Close()

        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(a).FileName)
      Next a

    Catch ex As Exception
      ' The first exception ends the whole loop. The file of the translation being read at that
      ' moment is unlocked, and the translations already listed stay in the panel.
      unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(a).FileName)

    End Try
  End Sub

  ''' <summary>
  ''' Handles a cross-reference link click. It moves the current position to the encoded book,
  ''' chapter and verse, rebuilds the main document, and refreshes both reference panels. Unlike
  ''' loadtopbottom, it does not reapply markup.
  ''' </summary>
  Public Sub refrenceload(sender As Object, e As System.Windows.RoutedEventArgs)
    On Error Resume Next
    Dim link As Hyperlink = CType(sender, Hyperlink)

    Dim str As String = link.Name
    ' "v40v5v9" splits into {"", "40", "5", "9"}, so parts 1 to 3 are book, chapter and verse.
    Dim nameParts() As String = str.Split("v")
    BibleChapterandVerseInfo.Booknumber = nameParts(1)
    BibleChapterandVerseInfo.Bookchapter = nameParts(2)
    BibleChapterandVerseInfo.Versenumber = nameParts(3)
    Dim tabNumber As Byte = giveTab()
    ' A tab number of 0 (name not parsed) is treated as tab 1, so the index below never goes
    ' negative.
    If tabNumber = 0 Then tabNumber = 1
    AddVerse(fd(tabNumber - 1))
    fd(tabNumber - 1).Blocks.FirstBlock.FlowDirection = Windows.FlowDirection.RightToLeft
    fd(tabNumber - 1).Focus()

    RecentBook.SaveRecent()

    Addreferenceforfiesttime()
    parallelVersefirsttime()
  End Sub
  ''' <summary>
  ''' Handles a chapter-link click. The number after "V" becomes the chapter and the verse is reset
  ''' to 1. Then the document, both panels and the markup are rebuilt for the current tab, the note
  ''' is stored, and the position is saved. Exceptions are swallowed.
  ''' </summary>
  Public Sub loadtopbottom(sender As Object, e As System.Windows.RoutedEventArgs)
    Try
      Dim link As Hyperlink = CType(sender, Hyperlink)
      Dim str As String = link.Name
      Dim nameParts() As String = str.Split("V")
      BibleChapterandVerseInfo.Bookchapter = nameParts(1)
      BibleChapterandVerseInfo.Versenumber = 1
      Dim tabNumber As Byte = giveTab()
      If tabNumber = 0 Then tabNumber = 1
      AddVerse(fd(tabNumber - 1))
      Addreferenceforfiesttime()
      parallelVersefirsttime()
      ' The shared MainFlowDocReader is the reader styled, not the link's own reader. The Byte tab
      ' number is passed as a string, so 2 becomes "2".
      LoadMarkup(MainFlowDocReader, tabNumber, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter)
      fd(tabNumber - 1).Focus()
      ' By now AddVerse has already reloaded txtNote through LoadNote for the new chapter. A
      ' non-empty box is saved, and an empty one leads to deletenote.
      If txtNote.Text <> "" Then
        SaveNote(txtNote.Text)
      Else
        deletenote()
      End If
      RecentBook.SaveRecent()
      If winmain.ParallelCompare.IsSelected = True Then
        winmain.TextParallel.Blocks.Clear()
      End If

    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Fills the first reference panel like Addreference does, but takes the verse from the stored
  ''' Versenumber instead of a link Name. It does not save the recent list or update the fast-access
  ''' fields. Errors are skipped statement by statement.
  ''' </summary>
  Public Sub Addreferenceforfiesttime()
    On Error Resume Next
    fdRef(0).Blocks.Clear()
    Dim cn As New ADODB.Connection
    Dim rs As New ADODB.Recordset
    Dim sql As String = String.Empty
    Dim conStr As String = String.Empty
    Dim tbname As String = Nothing
    unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(6) & "\CrossReference.crf")
    conStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(6) & "\CrossReference.crf"
    cn.Open(conStr)
    tbname = "Book" & CInt(BibleChapterandVerseInfo.Booknumber)
    sql = _
    " SELECT bible.book as book, " & _
    "bible.Chapter as chapter, " & _
    "bible.verse as verse, " & _
    "bible.scripture as scripture " & _
    "FROM  Bible Inner Join   " & tbname & "  On   " & _
                                      "bible.book = " & tbname & ".crfbook and  bible.chapter = " & tbname & ".crfchapter and  bible.verse = " & tbname & ".crfverse " & _
   "where  ( srcBook =" & CInt(BibleChapterandVerseInfo.Booknumber) & ") And ( srcChapter =" & CInt(BibleChapterandVerseInfo.Bookchapter) & " )  And ( srcVerse =" & CInt(BibleChapterandVerseInfo.Versenumber) & " ) " & _
   "order by " & tbname & ".srcBook , " & tbname & ".srcChapter , " & tbname & ".srcVerse, " & tbname & ".crfBook, " & tbname & ".crfChapter, " & tbname & ".crfVerse "

    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
    End With

    Dim paraBook As New Paragraph
    paraBook.TextAlignment = TextAlignment.Center
    paraBook.Foreground = Brushes.Red
    paraBook.FontSize = "18"
    paraBook.Inlines.Add(BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & BibleChapterandVerseInfo.Bookchapter & " " & "آیه" & " " & BibleChapterandVerseInfo.Versenumber)
    rPan(0).Header = "آیات مرتبط به " & BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & BibleChapterandVerseInfo.Bookchapter & " " & "آیه" & " " & BibleChapterandVerseInfo.Versenumber

    fdRef(0).Blocks.Add(paraBook)
    If rs.RecordCount = 0 Then
      Dim paraBook1 As New Paragraph
      paraBook1.TextAlignment = TextAlignment.Center
      paraBook1.Foreground = Brushes.Red
      paraBook1.FontSize = 28
      paraBook1.Inlines.Add("هیچ آیه مرتبطی برای انتخاب شما پیدا نشد" & vbCrLf)
      fdRef(0).Blocks.Add(paraBook1)
    End If

    Dim BibleChapterLink As New Paragraph
    For i = 1 To rs.RecordCount
      Dim strr As String = NameBook_Fa(rs.Fields("Book").Value) & " " & CInt((rs.Fields("Chapter").Value)) & " : " & CInt((rs.Fields("Verse").Value))
      Dim R As New Run(strr)
      Dim l2 As New Hyperlink(R)
      l2.Foreground = Brushes.DarkCyan
      l2.FontWeight = System.Windows.FontWeight.FromOpenTypeWeight(99)
      l2.Name = (Trim("v") & Trim(rs.Fields("Book").Value) & "v" & CInt((rs.Fields("Chapter").Value)) & "v" & CInt((rs.Fields("Verse").Value)))
      AddHandler l2.Click, AddressOf refrenceload
      BibleChapterLink.Inlines.Add(l2)
      BibleChapterLink.Inlines.Add("   " & ChangeWord(rs.Fields("scripture").Value))
      BibleChapterLink.FontSize = 20
      BibleChapterLink.Inlines.Add(New Windows.Documents.LineBreak)
      rs.MoveNext()
    Next

    fdRef(0).Blocks.Add(BibleChapterLink)
    fdRef(0).Focus()
    rs.Close()
    cn.Close()
    unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(6) & "\CrossReference.crf")

    Dim linkparaCopyright As New Paragraph
    linkparaCopyright.TextAlignment = TextAlignment.Center
    linkparaCopyright.Foreground = Brushes.Navy
    linkparaCopyright.FontSize = 12
    linkparaCopyright.FlowDirection = FlowDirection.LeftToRight
    linkparaCopyright.FontFamily = New FontFamily("Arial")
    Dim BrarirenBible As New Run("Bible Cross References, Copyright © 2005 - 2013, All rights reserved www.bibleapp.example")
    Dim lnkBrarirenBible As New Hyperlink(BrarirenBible)
    lnkBrarirenBible.Foreground = Brushes.Navy
    lnkBrarirenBible.Name = Trim("BrarirenSoftware")
    lnkBrarirenBible.TextDecorations = Nothing
    AddHandler lnkBrarirenBible.Click, AddressOf runhyperlink
    linkparaCopyright.Inlines.Add(lnkBrarirenBible)
    fdRef(0).Blocks.Add(linkparaCopyright)
  End Sub
  ''' <summary>
  ''' Fills the second reference panel like parallelVerse does, but uses the stored Versenumber for
  ''' every translation. An exception stops the loop and unlocks the file of the current
  ''' translation.
  ''' </summary>
  Public Sub parallelVersefirsttime()
    Dim a As Byte
    Try
      fdRef(1).Blocks.Clear()
      Dim Verse As String = 1
      Dim spv1() As String = Verse.Split("V")
      Dim cn As New ADODB.Connection
      Dim rs As New ADODB.Recordset
      Dim sql As String = String.Empty
      Dim conStr As String = String.Empty
      Dim firstIndex As Integer
      firstIndex = LBound(biblefilename)
      Dim limit As Integer
      limit = UBound(biblefilename)

      Dim paraBook As New Paragraph
      paraBook.TextAlignment = TextAlignment.Center
      paraBook.Foreground = Brushes.Red
      paraBook.FontSize = "18"
      paraBook.Inlines.Add("مقایسه " & " " & BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & BibleChapterandVerseInfo.Bookchapter & " " & "آیه" & " " & BibleChapterandVerseInfo.Versenumber & " " & "در تمامی ترجمه‌ها" & " ")
      rPan(1).Header = "مقایسه " & " " & BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) & " " & "فصل" & " " & BibleChapterandVerseInfo.Bookchapter & " " & "آیه" & " " & BibleChapterandVerseInfo.Versenumber & " " & "در تمامی ترجمه‌ها" & " "
      fdRef(1).Blocks.Add(paraBook)

      ' Same index range as parallelVerse: from LBound to UBound - 1. If UBound is 0 the range is
      ' empty and only the heading is shown.
      For a = firstIndex To (limit - 1)
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(a).FileName)
        conStr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(a).FileName
        cn.Open(conStr)
        sql = " SELECT * FROM  Bible where ( Book =" & Val(BibleChapterandVerseInfo.Booknumber) & ") And ( Chapter =" & Val(BibleChapterandVerseInfo.Bookchapter) & " )  And ( Verse =" & Val(BibleChapterandVerseInfo.Versenumber) & " ) " & _
                  "order by book , chapter , verse "

        With rs
          .Open(sql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End With

        Dim textBox1 As New TextBox
        If rs.RecordCount = 0 Then
        Else
          Dim paragrraph As New Paragraph
          If biblefilename(a).lan = "r" Then
            Dim translationNameRun As New Run(biblefilename(a).TabName)
            paragrraph.FlowDirection = FlowDirection.RightToLeft
            translationNameRun.Foreground = Brushes.Red
            paragrraph.Inlines.Add(translationNameRun)
            paragrraph.Inlines.Add(vbCr & Trim(ChangeWord(rs.Fields("scripture").Value)))
          Else
            Dim translationNameRun As New Run(biblefilename(a).TabName)
            paragrraph.FlowDirection = FlowDirection.LeftToRight
            translationNameRun.Foreground = Brushes.Red
            paragrraph.Inlines.Add(translationNameRun)
            paragrraph.Inlines.Add(vbCr & Trim(ChangeWord(rs.Fields("scripture").Value)))
          End If
          paragrraph.LineHeight = 1
          fdRef(1).Blocks.Add(paragrraph)

          rs.MoveNext()

        End If
        cn.Close()
        unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(a).FileName)
      Next a

    Catch ex As Exception
      unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & folderpath(0) & "\" & biblefilename(a).FileName)

    End Try

  End Sub

  Protected Delegate Sub EnableDownload()
  Protected Delegate Sub Updatedelegate(progress As Integer)

End Class
