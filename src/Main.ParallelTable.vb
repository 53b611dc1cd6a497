' Fills the TextParallel flow document with one chapter shown in one to five translations side by
' side. CreateParallelTableb adds a centred title. It then opens each chosen translation's
' database file through ADODB and Jet and runs the same book-and-chapter query on each. With one
' translation it writes a single paragraph of verses; otherwise it builds a table whose column k
' holds the translation picked in the (k+1)-th combo box. The table is filled one translation at a
' time, and PadRow creates missing rows and blank cells so each translation's verses land in its
' own column. Each file path goes to EncryptFile.unlock before its connection opens and again
' after it closes, and a credit line is always added last.
#Region "Import"
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Math
Imports Microsoft.VisualBasic
Imports ADODB

#End Region
Partial Public Class Main
    Inherits System.Windows.Window

    ''' <summary>
    ''' Builds the compare view for the current book and chapter in TextParallel. translationCount
    ''' is the number of translations to show. A value of 1 writes the chapter as running text.
    ''' Values 2 to 5 build a table with one column per translation, taken in order from Parallel1
    ''' to Parallel5. Any other value adds only the title and the credit line.
    ''' </summary>
    Public Sub CreateParallelTableb(ByRef translationCount As Byte)
        ' Any statement that raises an error is skipped and execution moves to the next one, so an
        ' error while opening or reading one translation does not end the method, and the credit
        ' line is still added.
        On Error Resume Next
        ' In VB.NET each name in this list gets its own new connection. Case 1 uses cn6 for its
        ' only file. The table cases use cn7 for the first column, cn6 for the second, and cn8,
        ' cn9 and cn10 for columns three to five.
        Dim cn6, cn7, cn8, cn9, cn10 As New ConnectionClass
        ' rs, rs1, rs2, rs3 and rs4 hold the chapter rows for columns one to five in that order.
        ' Each is read forward once with MoveNext and closed before its connection.
        Dim rs As New RecordsetClass
        Dim rs1 As New RecordsetClass
        Dim rs2 As New RecordsetClass
        Dim rs3 As New RecordsetClass
        Dim rs4 As New RecordsetClass
        ' cs holds each SQL text in turn, and in case 1 it is reused for the scripture text of the
        ' current verse.
        Dim cs, connectionString As String
        Dim myRun, run As Run
        Dim myHyperlink As Hyperlink
        Dim titlePara As Paragraph
        cs = String.Empty
        connectionString = String.Empty
        ' The title is appended to whatever TextParallel already holds. This method only adds
        ' blocks and never clears the document, so a caller that wants a fresh view has to empty
        ' it before calling.
        titlePara = New Paragraph
        ' The title is the book name looked up by book number, a fixed word, and Str of the
        ' chapter. Str prefixes a positive number with a space, so chapter 3 appears as " 3".
        run = New Run(BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) + " فصل " & Str(BibleChapterandVerseInfo.Bookchapter))
        titlePara.TextAlignment = TextAlignment.Center
        titlePara.Inlines.Add(run)
        TextParallel.Blocks.Add(titlePara)
        ' Each branch repeats the same open, read and close steps for every translation it shows.
        ' A change to the path, the query or the cell formatting has to be made in every branch
        ' that contains it.
        Select Case translationCount
            Case 1
                ' The path is the application folder, a fixed subfolder, folderpath(0) and the
                ' FileName of the biblefilename entry at the first combo's SelectedIndex. The same
                ' path is built again for the connection string and for the unlock call after
                ' closing, so all three must stay identical.
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                ' The Jet 4.0 OLE DB provider opens the file as an Access database. The string has
                ' no credentials, and Open is given empty user and password arguments.
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName
                cn6.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                ' Val then CInt turns the stored book and chapter into whole numbers before they
                ' are joined into the SQL, so only digits reach the query. Val("12x") gives 12,
                ' and text with no leading digits gives 0. The ORDER BY returns the chapter in
                ' verse order, and the display below relies on that order.
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs
                    ' A keyset cursor reports a real RecordCount, and the read loop uses that
                    ' count as its bound. A forward-only cursor reports -1, and the loop would
                    ' then not run.
                    .Open(cs, cn6, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With
                Dim i1 As Integer
                Dim chapterParagraph As Paragraph
                ' Case 1 puts the whole chapter into this one paragraph. Each verse ends with a
                ' carriage return instead of getting its own paragraph.
                chapterParagraph = New Paragraph
                ' Reads exactly RecordCount rows and moves forward once per pass. An empty chapter
                ' gives zero passes, and an empty paragraph is still added.
                For i1 = 1 To rs.RecordCount
                    ' Str puts a space before a positive number, so verse 5 is shown as " 5" ahead
                    ' of its link text.
                    myRun = New Run(Str(rs.Fields.Item("Verse").Value))
                    myHyperlink = New Hyperlink(myRun)
                    myHyperlink.Foreground = System.Windows.Media.Brushes.Red
                    ' The name is "V" plus the trimmed verse value, e.g. "V5" for verse 5.
                    ' Addreference handles this link's Click.
                    myHyperlink.Name = Trim("V" + Trim(rs.Fields.Item("Verse").Value.ToString))
                    AddHandler myHyperlink.Click, AddressOf Addreference
                    chapterParagraph.Inlines.Add(myHyperlink)
                    ' Verse2 is optional. When its text is empty, only the main verse link is
                    ' added.
                    If Len(rs.Fields.Item("Verse2").Value.ToString) <> 0 Then
                        Dim myRun2 As Run
                        myRun2 = New Run(rs.Fields.Item("Verse2").Value)
                        myRun2.Foreground = System.Windows.Media.Brushes.Red
                        Dim myHyperlink2 As Hyperlink
                        myHyperlink2 = New Hyperlink(myRun2)
                        myHyperlink2.Foreground = System.Windows.Media.Brushes.Red
                        ' Spaces and hyphens are removed before the name is formed, so a Verse2
                        ' value of "- 7" gives the name "V7".
                        Dim str As String = Replace(rs.Fields.Item("Verse2").Value.ToString, " ", "")
                        str = Replace(str, "-", "")
                        myHyperlink2.Name = Trim("V" + Trim(str))
                        chapterParagraph.Inlines.Add(myHyperlink2)

                    End If

                    ' For a translation whose lan is "r", the scripture is passed through
                    ' PersianChar.ChangeWord. Any other translation is shown exactly as stored.
                    If CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).lan = "r" Then
                        cs = PersianChar.ChangeWord(rs.Fields.Item("scripture").Value)
                    Else : cs = rs.Fields.Item("scripture").Value
                    End If
                    ' Three spaces separate the number from the text. The vbCr ending makes the
                    ' next verse start on a new line within the same paragraph.
                    chapterParagraph.Inlines.Add("   " + Trim(cs) + vbCr)

                    ' MoveNext must stay last in the pass, because every field read above belongs
                    ' to the current row.
                    rs.MoveNext()
                Next
                TextParallel.Blocks.Add(chapterParagraph)

                ' Direction and font are set on the whole TextParallel, not per paragraph, so the
                ' title follows them too. The table branches never change
                ' TextParallel.FlowDirection, so a direction set here stays in force on later
                ' calls.
                If CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).lan = "r" Then
                    TextParallel.FlowDirection = FlowDirection.RightToLeft
                Else
                    TextParallel.FlowDirection = FlowDirection.LeftToRight
                    TextParallel.FontFamily = New System.Windows.Media.FontFamily("Arial")
                End If
                ' The recordset closes before its connection. The second EncryptFile.unlock call
                ' on the same path runs only after both are closed, so Jet no longer has the file
                ' open at that point.
                rs.Close()
                cn6.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
            ' Two columns: column 0 comes from the first combo and column 1 from the second, each
            ' through its own connection and recordset.
            Case 2
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName
                ' The first column's file opens on cn7 here, not cn6 as in case 1. cn6 then serves
                ' the second combo's file.
                cn7.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs
                    .Open(cs, cn7, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With
                ' From the second combo on, the index into biblefilename is one lower than
                ' SelectedIndex. Choosing item 3 in Parallel2 opens entry 2, while Parallel1 uses
                ' its index as it is.
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName
                cn6.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                ' The query text is identical for every translation, so every file is read for the
                ' same book and chapter.
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs1
                    .Open(cs, cn6, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With
                ' One column is added per translation. Row 0 holds the combo texts, and row n
                ' holds the n-th record of each translation.
                Dim table As New Table
                Dim i2 As Integer

                For i2 = 1 To translationCount
                    table.Columns.Add(New TableColumn())
                Next i2
                ' All rows live in the single row group 0, which every later index into RowGroups
                ' assumes.
                table.RowGroups.Add(New TableRowGroup())
                ' CellSpacing 30 spaces out the cells, which keeps neighbouring translations
                ' apart.
                table.CellSpacing = 30
                Dim row As New TableRow

                ' Row 0 is the header, so verse rows start at index 1. That is why every read loop
                ' counts from 1 and uses its counter directly as the row index.
                table.RowGroups(0).Rows.Add(New TableRow())

                row = table.RowGroups(0).Rows(0)
                ' Font size and weight set on the row apply to every header cell in it.
                row.FontSize = 18
                row.FontWeight = FontWeights.Bold

                ' Header cells show each combo's displayed Text, so the heading matches the
                ' translation chosen for that column.
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel1.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel2.Text))))

                row.Cells(0).TextAlignment = TextAlignment.Center
                row.Cells(1).TextAlignment = TextAlignment.Center
                table.RowGroups(0).Rows(0).Cells(0).LineHeight = 1

                Dim i3, r1, r2, j, i As Integer

                ' Only the first translation creates a row for every one of its records. After
                ' this loop the table has RecordCount + 1 rows, and later columns add rows only
                ' past that, through PadRow.
                For i3 = 1 To rs.RecordCount

                    table.RowGroups(0).Rows.Add(New TableRow())

                    Dim myHyperlink0 As Hyperlink
                    Dim myRun0 As Run
                    Dim pp As New Paragraph

                    ' Only the first column gets a clickable verse-number link. The other columns
                    ' show the number as plain text.
                    myRun0 = New Run(Str(rs.Fields.Item("Verse").Value))
                    myHyperlink0 = New Hyperlink(myRun0)
                    myHyperlink0.Foreground = System.Windows.Media.Brushes.Red
                    myHyperlink0.Name = Trim("V" + Trim(rs.Fields.Item("Verse").Value.ToString))
                    AddHandler myHyperlink0.Click, AddressOf Addreference
                    pp.Inlines.Add(myHyperlink0)
                    ' Here ChangeWord is applied whatever the translation's lan value is, unlike
                    ' case 1. In the table, lan only chooses the cell's direction and font below.
                    pp.Inlines.Add(" " + rs.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs.Fields.Item("Scripture").Value))

                    ' The row was created empty just above, so this cell becomes index 0, the
                    ' first translation's column.
                    table.RowGroups(0).Rows(i3).Cells.Add(New TableCell(pp))
                    ' Even-numbered rows are shaded. Later columns set the same colour on the same
                    ' rows, so the stripes follow the row number, not the translation.
                    If i3 Mod 2 = 0 Then table.RowGroups(0).Rows(i3).Background = System.Windows.Media.Brushes.LightBlue

                    ' Direction and font are set per cell, so each column can run in its own
                    ' direction whatever the others use.
                    If CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).lan = "r" Then
                        table.RowGroups(0).Rows(i3).Cells(0).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(i3).Cells(0).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(i3).Cells(0).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If

                    ' The cursor moves on only after the row for this record is complete.
                    rs.MoveNext()
                Next
                ' Cells are paired by position in each ordered result, not by verse number. The
                ' r1-th record here goes into row r1 whatever verse the first column shows there,
                ' so a translation that skips or merges a verse shifts every row after it.
                For r1 = 1 To rs1.RecordCount

                    ' A row is added only where the translations to the left had none, and a column
                    ' left without a cell in this row gets a blank one, so the text lands in column
                    ' 1. Example: with 30 verses in the first translation and 31 here, row 31 gets
                    ' a blank cell and then verse 31.
                    PadRow(table, r1, 1)
                    ' The plain-text cell joins Str of VERSE (with its leading space), VERSE2,
                    ' three spaces and the converted text. After PadRow it becomes cell index 1 of
                    ' the row.
                    table.RowGroups(0).Rows(r1).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs1.Fields.Item("VERSE").Value) + rs1.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs1.Fields.Item("Scripture").Value)))))
                    If r1 Mod 2 = 0 Then table.RowGroups(0).Rows(r1).Background = System.Windows.Media.Brushes.LightBlue

                    ' The language test uses the same one-lower index as the file that was opened,
                    ' so the cell's direction matches the translation shown in it.
                    If CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r1).Cells(1).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r1).Cells(1).FlowDirection = FlowDirection.LeftToRight
                        ' Arial is applied only to non-"r" cells. Right-to-left cells keep the
                        ' font inherited from the document.
                        table.RowGroups(0).Rows(r1).Cells(1).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If

                    rs1.MoveNext()
                Next
                ' The table is added to the document only after every column has been filled.
                TextParallel.Blocks.Add(table)
                ' ColumnGap is a Double, so this string is converted to 20. Only the two-column
                ' branch sets it, and the value stays on TextParallel afterwards.
                TextParallel.ColumnGap = "20.0"
                ' Files are closed in the order they were opened, and each one's second unlock
                ' call runs right after its own recordset and connection close.
                rs.Close()
                cn7.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                rs1.Close()
                cn6.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName)
            ' Three columns: the same steps as case 2, with cn8 and rs2 serving the third combo's
            ' file.
            Case 3
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName
                cn7.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs
                    .Open(cs, cn7, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName
                cn6.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs1
                    .Open(cs, cn6, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName
                ' cn8 is used only from three columns upward.
                cn8.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs2
                    .Open(cs, cn8, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With
                ' Declared inside this Case block, so the name can repeat in every branch without
                ' a clash.
                Dim table As New Table
                Dim i3 As Integer


                For i3 = 1 To translationCount
                    table.Columns.Add(New TableColumn())
                Next i3
                table.RowGroups.Add(New TableRowGroup())
                table.CellSpacing = 30
                Dim row As New TableRow

                table.RowGroups(0).Rows.Add(New TableRow())

                ' row now refers to the header row that was just added.
                row = table.RowGroups(0).Rows(0)
                row.FontSize = 18
                row.FontWeight = FontWeights.Bold

                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel1.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel2.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel3.Text))))

                row.Cells(0).TextAlignment = TextAlignment.Center
                row.Cells(1).TextAlignment = TextAlignment.Center
                row.Cells(2).TextAlignment = TextAlignment.Center
                table.RowGroups(0).Rows(0).Cells(0).LineHeight = 1

                Dim i4, r3, r1, r2 As Integer

                ' Row i4 is created here for the i4-th verse of the first translation, directly
                ' below the header for i4 = 1.
                For i4 = 1 To rs.RecordCount

                    table.RowGroups(0).Rows.Add(New TableRow())

                    Dim myHyperlink0 As Hyperlink
                    Dim myRun0 As Run
                    Dim pp As New Paragraph

                    myRun0 = New Run(Str(rs.Fields.Item("Verse").Value))
                    myHyperlink0 = New Hyperlink(myRun0)
                    myHyperlink0.Foreground = System.Windows.Media.Brushes.Red
                    myHyperlink0.Name = Trim("V" + Trim(rs.Fields.Item("Verse").Value.ToString))
                    AddHandler myHyperlink0.Click, AddressOf Addreference
                    pp.Inlines.Add(myHyperlink0)
                    ' The verse link, VERSE2 and the converted text share one paragraph, so the
                    ' first column's cell holds all three.
                    pp.Inlines.Add(" " + rs.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs.Fields.Item("Scripture").Value))

                    table.RowGroups(0).Rows(i4).Cells.Add(New TableCell(pp))
                    If i4 Mod 2 = 0 Then table.RowGroups(0).Rows(i4).Background = System.Windows.Media.Brushes.LightBlue
                    ' The direction test for column 0 uses Parallel1 without the one-lower offset,
                    ' matching how its file was opened.
                    If CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).lan = "r" Then
                        table.RowGroups(0).Rows(i4).Cells(0).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(i4).Cells(0).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(i4).Cells(0).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If

                    rs.MoveNext()
                Next
                ' PadRow with column index 1 adds a row only when the first translation had fewer
                ' records, and then gives it a blank first cell.
                For r1 = 1 To rs1.RecordCount

                    PadRow(table, r1, 1)



                    ' The second translation's text goes to index 1 because PadRow guarantees
                    ' exactly one cell before it.
                    table.RowGroups(0).Rows(r1).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs1.Fields.Item("VERSE").Value) + rs1.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs1.Fields.Item("Scripture").Value)))))
                    If r1 Mod 2 = 0 Then table.RowGroups(0).Rows(r1).Background = System.Windows.Media.Brushes.LightBlue
                    If CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r1).Cells(1).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r1).Cells(1).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r1).Cells(1).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If

                    ' Each column's loop runs the full length of its own record set, so columns
                    ' are filled one after another, not row by row.
                    rs1.MoveNext()
                Next


                ' For the third column blank cells fill the columns to its left that have no cell
                ' in this row.
                For r2 = 1 To rs2.RecordCount

                    ' With index 2, a row past every earlier column gets two blank cells, and a
                    ' row the second translation did not reach gets one blank in column 1.
                    ' Example: 30, 28 and 30 records give row 29 the cells verse 29, blank, verse
                    ' 29.
                    PadRow(table, r2, 2)
                    table.RowGroups(0).Rows(r2).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs2.Fields.Item("VERSE").Value) + rs2.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs2.Fields.Item("Scripture").Value)))))
                    If r2 Mod 2 = 0 Then table.RowGroups(0).Rows(r2).Background = System.Windows.Media.Brushes.LightBlue
                    If CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).lan = "r" Then
                        ' Cells(2) is the cell just added, since PadRow left exactly two cells
                        ' before it.
                        table.RowGroups(0).Rows(r2).Cells(2).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r2).Cells(2).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r2).Cells(2).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If
                    rs2.MoveNext()
                Next
                TextParallel.Blocks.Add(table)
                ' All three files stay open until the table is complete and then close in column
                ' order.
                rs.Close()
                cn7.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                rs1.Close()
                cn6.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName)
                rs2.Close()
                cn8.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName)
            ' Four columns: cn9 and rs3 serve the fourth combo's file, and the first three are
            ' opened as in case 3.
            Case 4
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName
                cn7.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs
                    .Open(cs, cn7, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName
                cn6.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs1
                    .Open(cs, cn6, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName
                cn8.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs2
                    .Open(cs, cn8, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                ' The fourth file's path is built from Parallel4 with the same one-lower index
                ' into biblefilename.
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel4.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel4.SelectedIndex - 1).FileName
                cn9.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs3
                    .Open(cs, cn9, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With
                Dim table As New Table
                Dim i4 As Integer


                For i4 = 1 To translationCount
                    table.Columns.Add(New TableColumn())
                Next i4
                table.RowGroups.Add(New TableRowGroup())
                table.CellSpacing = 30
                Dim row As New TableRow

                table.RowGroups(0).Rows.Add(New TableRow())

                row = table.RowGroups(0).Rows(0)
                row.FontSize = 18
                row.FontWeight = FontWeights.Bold

                ' One header cell per combo, in combo order, so header index k lines up with data
                ' column k.
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel1.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel2.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel3.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel4.Text))))
                row.Cells(0).TextAlignment = TextAlignment.Center
                row.Cells(1).TextAlignment = TextAlignment.Center
                row.Cells(2).TextAlignment = TextAlignment.Center
                row.Cells(3).TextAlignment = TextAlignment.Center

                table.RowGroups(0).Rows(0).Cells(0).LineHeight = 1

                ' In this branch r3 counts the fourth column's rows, while in case 5 r4 does. The
                ' counters carry no meaning beyond the row index.
                Dim i5, r3, r1, r2, r4 As Integer

                For i5 = 1 To rs.RecordCount

                    table.RowGroups(0).Rows.Add(New TableRow())

                    Dim myHyperlink0 As Hyperlink
                    Dim myRun0 As Run
                    Dim pp As New Paragraph

                    myRun0 = New Run(Str(rs.Fields.Item("Verse").Value))
                    myHyperlink0 = New Hyperlink(myRun0)
                    myHyperlink0.Foreground = System.Windows.Media.Brushes.Red
                    myHyperlink0.Name = Trim("V" + Trim(rs.Fields.Item("Verse").Value.ToString))
                    AddHandler myHyperlink0.Click, AddressOf Addreference
                    pp.Inlines.Add(myHyperlink0)
                    ' The first column's text is built the same way in every table branch, with
                    ' the link first and then VERSE2 and the converted text.
                    pp.Inlines.Add(" " + rs.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs.Fields.Item("Scripture").Value))

                    table.RowGroups(0).Rows(i5).Cells.Add(New TableCell(pp))
                    If i5 Mod 2 = 0 Then table.RowGroups(0).Rows(i5).Background = System.Windows.Media.Brushes.LightBlue


                    If CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).lan = "r" Then
                        table.RowGroups(0).Rows(i5).Cells(0).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(i5).Cells(0).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(i5).Cells(0).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If


                    rs.MoveNext()
                Next
                ' Rows already made by the first column are reused; only rows past its length are
                ' created here.
                For r1 = 1 To rs1.RecordCount

                    PadRow(table, r1, 1)

                    table.RowGroups(0).Rows(r1).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs1.Fields.Item("VERSE").Value) + rs1.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs1.Fields.Item("Scripture").Value)))))

                    If r1 Mod 2 = 0 Then table.RowGroups(0).Rows(r1).Background = System.Windows.Media.Brushes.LightBlue
                    If CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r1).Cells(1).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r1).Cells(1).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r1).Cells(1).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If


                    rs1.MoveNext()
                Next

                ' The third translation pads to two cells before adding its own.
                For r2 = 1 To rs2.RecordCount

                    PadRow(table, r2, 2)
                    table.RowGroups(0).Rows(r2).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs2.Fields.Item("VERSE").Value) + rs2.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs2.Fields.Item("Scripture").Value)))))

                    If r2 Mod 2 = 0 Then table.RowGroups(0).Rows(r2).Background = System.Windows.Media.Brushes.LightBlue
                    If CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r2).Cells(2).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r2).Cells(2).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r2).Cells(2).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If
                    rs2.MoveNext()
                Next


                ' The fourth column likewise fills the columns to its left with blank cells.
                For r3 = 1 To rs3.RecordCount

                    ' Column index 3 brings the row to three cells before the fourth translation's
                    ' cell is added. Example: 25, 25, 25 and 26 records give row 26 three blank
                    ' cells and then verse 26.
                    PadRow(table, r3, 3)
                    table.RowGroups(0).Rows(r3).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs3.Fields.Item("VERSE").Value) + rs3.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs3.Fields.Item("Scripture").Value)))))

                    If r3 Mod 2 = 0 Then table.RowGroups(0).Rows(r3).Background = System.Windows.Media.Brushes.LightBlue
                    ' Cells(3) is the fourth translation's cell, set right-to-left or
                    ' left-to-right from that file's lan value.
                    If CheckFolderandFile.biblefilename(Parallel4.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r3).Cells(3).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r3).Cells(3).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r3).Cells(3).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If
                    rs3.MoveNext()
                Next
                ' The finished four-column table goes into the document before any file is closed.
                TextParallel.Blocks.Add(table)
                rs.Close()
                cn7.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                rs1.Close()
                cn6.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName)
                rs2.Close()
                cn8.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName)
                rs3.Close()
                cn9.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel4.SelectedIndex - 1).FileName)
            ' Five columns: cn10 and rs4 serve the fifth combo's file, and all five connections
            ' are open at once while the table is built.
            Case 5
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName
                cn7.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs
                    .Open(cs, cn7, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName
                cn6.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs1
                    .Open(cs, cn6, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName
                cn8.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs2
                    .Open(cs, cn8, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel4.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel4.SelectedIndex - 1).FileName
                cn9.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs3
                    .Open(cs, cn9, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With

                ' The fifth file's path comes from Parallel5 with the same one-lower index.
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel5.SelectedIndex - 1).FileName)
                connectionString = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel5.SelectedIndex - 1).FileName
                cn10.Open(connectionString, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
                cs = " SELECT * FROM  Bible where ( Book =" & CInt(Val(BibleChapterandVerseInfo.Booknumber)) & ") And ( Chapter =" & CInt(Val(BibleChapterandVerseInfo.Bookchapter)) & " ) order by book , chapter , verse "
                With rs4
                    .Open(cs, cn10, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                End With
                Dim table As New Table
                Dim i4 As Integer


                ' translationCount is 5 here, so five columns are created to match the five header
                ' cells below.
                For i4 = 1 To translationCount
                    table.Columns.Add(New TableColumn())
                Next i4
                table.RowGroups.Add(New TableRowGroup())
                table.CellSpacing = 30
                Dim row As New TableRow

                table.RowGroups(0).Rows.Add(New TableRow())

                row = table.RowGroups(0).Rows(0)
                row.FontSize = 18
                row.FontWeight = FontWeights.Bold

                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel1.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel2.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel3.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel4.Text))))
                row.Cells.Add(New TableCell(New Paragraph(New Run(Parallel5.Text))))
                row.Cells(0).TextAlignment = TextAlignment.Center
                row.Cells(1).TextAlignment = TextAlignment.Center
                row.Cells(2).TextAlignment = TextAlignment.Center
                row.Cells(3).TextAlignment = TextAlignment.Center
                row.Cells(4).TextAlignment = TextAlignment.Center
                table.RowGroups(0).Rows(0).Cells(0).LineHeight = 1

                Dim i5, r3, r1, r2, r4, r5 As Integer

                ' The first translation again sets the base row count, one row per record after
                ' the header.
                For i5 = 1 To rs.RecordCount

                    table.RowGroups(0).Rows.Add(New TableRow())


                    Dim myHyperlink0 As Hyperlink
                    Dim myRun0 As Run
                    Dim pp As New Paragraph

                    myRun0 = New Run(Str(rs.Fields.Item("Verse").Value))
                    myHyperlink0 = New Hyperlink(myRun0)
                    myHyperlink0.Foreground = System.Windows.Media.Brushes.Red
                    myHyperlink0.Name = Trim("V" + Trim(rs.Fields.Item("Verse").Value.ToString))
                    AddHandler myHyperlink0.Click, AddressOf Addreference
                    pp.Inlines.Add(myHyperlink0)

                    ' VERSE2 follows the link after a single space, and three spaces separate it
                    ' from the converted scripture.
                    pp.Inlines.Add(" " + rs.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs.Fields.Item("Scripture").Value))

                    table.RowGroups(0).Rows(i5).Cells.Add(New TableCell(pp))
                    If i5 Mod 2 = 0 Then table.RowGroups(0).Rows(i5).Background = System.Windows.Media.Brushes.LightBlue


                    If CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).lan = "r" Then
                        table.RowGroups(0).Rows(i5).Cells(0).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(i5).Cells(0).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(i5).Cells(0).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If


                    rs.MoveNext()
                Next
                ' Columns two to five are filled in sequence, each starting again at row 1.
                For r1 = 1 To rs1.RecordCount

                    PadRow(table, r1, 1)


                    table.RowGroups(0).Rows(r1).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs1.Fields.Item("VERSE").Value) + rs1.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs1.Fields.Item("Scripture").Value)))))
                    If r1 Mod 2 = 0 Then table.RowGroups(0).Rows(r1).Background = System.Windows.Media.Brushes.LightBlue

                    If CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r1).Cells(1).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r1).Cells(1).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r1).Cells(1).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If


                    rs1.MoveNext()
                Next


                ' Column index 2 pads rows the second translation did not reach before the third
                ' translation's text is added.
                For r2 = 1 To rs2.RecordCount

                    PadRow(table, r2, 2)

                    table.RowGroups(0).Rows(r2).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs2.Fields.Item("VERSE").Value) + rs2.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs2.Fields.Item("Scripture").Value)))))

                    If r2 Mod 2 = 0 Then table.RowGroups(0).Rows(r2).Background = System.Windows.Media.Brushes.LightBlue
                    If CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r2).Cells(2).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r2).Cells(2).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r2).Cells(2).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If
                    rs2.MoveNext()
                Next
                ' In this branch r4 serves the fourth column and r5 the fifth.
                For r4 = 1 To rs3.RecordCount

                    PadRow(table, r4, 3)

                    ' The fourth translation's cell lands at index 3 after padding.
                    table.RowGroups(0).Rows(r4).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs3.Fields.Item("VERSE").Value) + rs3.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs3.Fields.Item("Scripture").Value)))))
                    If r4 Mod 2 = 0 Then table.RowGroups(0).Rows(r4).Background = System.Windows.Media.Brushes.LightBlue
                    If CheckFolderandFile.biblefilename(Parallel4.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r4).Cells(3).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r4).Cells(3).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r4).Cells(3).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If
                    rs3.MoveNext()
                Next


                ' The fifth column likewise fills the columns to its left with blank cells, and it
                ' sets direction on cell index 4.
                For r5 = 1 To rs4.RecordCount

                    ' With index 4, a new row past every earlier column gets four blank cells
                    ' before this one. If the first column is the longest, PadRow adds no rows and
                    ' only pads cells.
                    PadRow(table, r5, 4)
                    table.RowGroups(0).Rows(r5).Cells.Add(New TableCell(New Paragraph(New Run(Str(rs4.Fields.Item("VERSE").Value) + rs4.Fields.Item("VERSE2").Value + "   " + PersianChar.ChangeWord(rs4.Fields.Item("Scripture").Value)))))
                    If r5 Mod 2 = 0 Then table.RowGroups(0).Rows(r5).Background = System.Windows.Media.Brushes.LightBlue

                    ' Direction for index 4 is chosen from the fifth file's lan value.
                    If CheckFolderandFile.biblefilename(Parallel5.SelectedIndex - 1).lan = "r" Then
                        table.RowGroups(0).Rows(r5).Cells(4).FlowDirection = FlowDirection.RightToLeft
                    Else
                        table.RowGroups(0).Rows(r5).Cells(4).FlowDirection = FlowDirection.LeftToRight
                        table.RowGroups(0).Rows(r5).Cells(4).FontFamily = New System.Windows.Media.FontFamily("Arial")
                    End If

                    rs4.MoveNext()
                Next

                TextParallel.Blocks.Add(table)
                ' Each of the five files is closed and passed to EncryptFile.unlock again, in the
                ' order the files were opened.
                rs.Close()
                cn7.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel1.SelectedIndex).FileName)
                rs1.Close()
                cn6.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel2.SelectedIndex - 1).FileName)
                rs2.Close()
                cn8.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel3.SelectedIndex - 1).FileName)
                rs3.Close()
                cn9.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel4.SelectedIndex - 1).FileName)
                rs4.Close()
                cn10.Close()
                EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Parallel5.SelectedIndex - 1).FileName)
        End Select
        ' The credit paragraph is added in every case, including counts outside 1 to 5. It sets
        ' its own left-to-right direction and Arial font, so it does not follow the direction set
        ' on TextParallel.
        Dim creditParagraph As New Paragraph
        creditParagraph.TextAlignment = TextAlignment.Center
        creditParagraph.Foreground = System.Windows.Media.Brushes.Navy
        creditParagraph.FontSize = 12
        creditParagraph.FlowDirection = FlowDirection.LeftToRight
        creditParagraph.FontFamily = New System.Windows.Media.FontFamily("Arial")
        Dim creditRun As Run
        Dim creditLink As Hyperlink
        creditRun = New Run("Compare Bible Translations, Copyright © 2005 - 2013, All rights reserved www.parallelbible.example")
        creditLink = New Hyperlink(creditRun)
        creditLink.Foreground = System.Windows.Media.Brushes.Navy
        ' Nothing as TextDecorations removes the hyperlink's default underline, so the credit
        ' reads as plain navy text.
        creditLink.TextDecorations = Nothing
        creditLink.Name = "BrarirenSoftware"
        creditLink.TextDecorations = Nothing
        ' Clicking the credit goes to runhyperlink, while verse links go to Addreference.
        AddHandler creditLink.Click, AddressOf runhyperlink
        creditParagraph.Inlines.Add(creditLink)

        TextParallel.Blocks.Add(creditParagraph)
        ' Focus moves to TextParallel only once the whole view is in place.
        TextParallel.Focus()
    End Sub
    ''' <summary>
    ''' Gives the table row rowIndex, and a cell in each of its columns before columnIndex (a blank
    ''' one where the translation of that column has no verse there), so the next cell lands in column columnIndex.
    ''' </summary>
    Private Shared Sub PadRow(ByVal table As Table, ByVal rowIndex As Integer, ByVal columnIndex As Integer)
        ' Adds at most one row, which is enough because the callers step rowIndex up by one and
        ' rows 0 to rowIndex - 1 already exist. Example: with a header plus 30 verse rows, Count
        ' is 31, so rowIndex 31 creates row 31 and rowIndex 30 creates nothing.
        If table.RowGroups(0).Rows.Count <= rowIndex Then table.RowGroups(0).Rows.Add(New TableRow())
        ' Blank cells are added until the row has columnIndex cells, so the caller's next
        ' Cells.Add lands at index columnIndex. Example: a row with one cell and columnIndex 3
        ' gets two blanks. A row that already has enough cells is left unchanged.
        Do While table.RowGroups(0).Rows(rowIndex).Cells.Count < columnIndex : table.RowGroups(0).Rows(rowIndex).Cells.Add(New TableCell()) : Loop
    End Sub
End Class
