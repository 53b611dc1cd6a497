' Builds the reading view for one Bible chapter inside a flow document and handles moving between
' chapters. AddVerse reads the current book and chapter from BibleChapterandVerseInfo and queries
' that chapter from the Jet database file of the tab whose number is encoded in the document's
' name. It then rebuilds the document as a chapter link bar, a title, the verses with their
' subject headings, a credit line and a second chapter link bar. Each chapter link calls
' loadtopbottom, which stores the clicked chapter in the shared state and calls AddVerse again.
Imports Telerik.Windows.Controls.Docking
Imports System.Linq
Imports Telerik.Windows.Documents
Imports Telerik.Windows.Controls.TreeView
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Telerik.Windows.Input
Imports System.Windows
Imports System.Windows.Media

Partial Public Class Main
    Inherits System.Windows.Window

    ''' <summary>
    ''' Expects sender to be a FlowDocument whose Name holds a 1-based tab number after an
    ''' underscore. The document's existing blocks are replaced on every call.
    ''' </summary>
    Sub AddVerse(ByVal sender As Object)
        ' A failing statement is skipped and execution continues with the next one, so the method
        ' carries on rendering rather than raising an error.
        On Error Resume Next
        ' VNumber is a counter kept outside this method; it is reset here and raised once per
        ' record, so it ends equal to the number of verses shown for this chapter.
        VNumber = 0
        Dim mycon As ADODB.Connection
        Dim connpath As String
        Dim senderTag As System.Windows.Documents.FlowDocument = sender
        Dim Literature As String = senderTag.Name

        Dim Tab As Byte

        senderTag.Blocks.Clear()
        mycon = New ADODB.Connection
        Dim myrst As New ADODB.Recordset
        Dim sqlstring As String = String.Empty
        connpath = String.Empty
        Dim tabParts() As String = sender.Name.Split(New Char() {"_"c})
        ' The part after the first underscore is converted to a number and made 0-based. For
        ' example, a name "x_3" gives Tab 2, which indexes CheckFolderandFile.biblefilename.
        Tab = tabParts(1) - 1
        ' Val turns the stored book and chapter into numbers for the filter, and the ORDER BY
        ' makes the records arrive in verse order for the loop below.
        sqlstring = " SELECT * FROM  Bible where ( Book =" & Val(BibleChapterandVerseInfo.Booknumber) & ") And ( Chapter =" & Val(BibleChapterandVerseInfo.Bookchapter) & " ) order by book , chapter , verse "
        ' The database path is the application folder, then "brariren", then the first entry of
        ' folderpath, then the file name of the selected tab's translation.
        connpath = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Tab).FileName
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Tab).FileName)

        mycon.Open(connpath)
        ' A keyset cursor reports a real RecordCount, which the verse loop
        ' uses as its bound; a forward-only cursor would report -1.
        myrst.Open(sqlstring, mycon, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Dim chap As Byte

        Dim V As Integer
        Dim Checksubject As String = ""

        Dim paragraph As System.Windows.Documents.Paragraph
        paragraph = New System.Windows.Documents.Paragraph
        ' Top chapter bar: one link per chapter of the current book. Str adds a leading space to
        ' positive numbers, so Trim makes the name "V5" for chapter 5, and loadtopbottom later
        ' splits on "V" to recover 5.
        For chap = 1 To BibleChapterandVerseInfo.ChapterCount(BibleChapterandVerseInfo.Booknumber)
            Dim Hprun As New System.Windows.Documents.Run(Str(chap) & " ")
            Dim hyperlm As New System.Windows.Documents.Hyperlink(Hprun)
            hyperlm.Name = Trim("V" & Trim(Str(chap)))
            ' The current chapter is drawn white on black and larger so the reader can spot it in
            ' the bar.
            If chap = BibleChapterandVerseInfo.Bookchapter Then
                hyperlm.Foreground = System.Windows.Media.Brushes.White
                hyperlm.Background = System.Windows.Media.Brushes.Black
                hyperlm.FontSize = "14"
                hyperlm.FlowDirection = System.Windows.FlowDirection.LeftToRight
            Else
                hyperlm.Foreground = System.Windows.Media.Brushes.Red
                hyperlm.Background = System.Windows.Media.Brushes.White
                hyperlm.FlowDirection = System.Windows.FlowDirection.LeftToRight

                hyperlm.FontSize = "12"
            End If
            hyperlm.ToolTip = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) + " فصل " + Str(chap)
            hyperlm.TextDecorations = Nothing
            AddHandler hyperlm.Click, AddressOf loadtopbottom

            paragraph.Inlines.Add(hyperlm)
        Next
        ' A line height of 1 keeps the wrapped rows of chapter numbers tightly packed.
        paragraph.LineHeight = 1

        senderTag.Blocks.Add(paragraph)
        senderTag.Blocks.FirstBlock.FlowDirection = System.Windows.FlowDirection.RightToLeft

        Dim titleParagraph As New System.Windows.Documents.Paragraph()
        titleParagraph.TextAlignment = TextAlignment.Center
        titleParagraph.Foreground = Brushes.LightSkyBlue
        titleParagraph.FontSize = "18"
        titleParagraph.FontWeight = FontWeights.Bold

        ' A lan of "r" marks a right-to-left translation: the title uses the Persian book name and
        ' runs right to left. Any other value uses the English book name and left-to-right layout.
        If CheckFolderandFile.biblefilename(Tab).lan = "r" Then
            titleParagraph.FlowDirection = System.Windows.FlowDirection.RightToLeft
            titleParagraph.Inlines.Add(vbCrLf & BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) + " فصل " + BibleChapterandVerseInfo.Bookchapter & vbCrLf)
            paragraph.FlowDirection = System.Windows.FlowDirection.RightToLeft
            senderTag.Blocks.FirstBlock.FlowDirection = System.Windows.FlowDirection.RightToLeft
        Else
            titleParagraph.FlowDirection = System.Windows.FlowDirection.LeftToRight
            titleParagraph.Inlines.Add(vbCrLf & BibleChapterandVerseInfo.NameBook_EN(BibleChapterandVerseInfo.Booknumber) + " Chapter " + BibleChapterandVerseInfo.Bookchapter & vbCrLf)
            paragraph.FlowDirection = System.Windows.FlowDirection.LeftToRight
            senderTag.FlowDirection = System.Windows.FlowDirection.LeftToRight
        End If

        senderTag.Blocks.Add(titleParagraph)

        ' All verses, subject headings and the not-found notice go into this single paragraph.
        Dim para As New System.Windows.Documents.Paragraph()
        Dim Tn As New System.Windows.Controls.TextBox
        Checksubject = ""

        For V = 1 To myrst.RecordCount
            VNumber = VNumber + 1

            ' In Visual Basic a string compared with Nothing also matches the empty string, so
            ' verses without a subject add no heading.
            If myrst.Fields("Subject").Value.ToString = Nothing Then
            Else
                ' Compared in the form kept below (trimmed, "\n" replaced), so a subject shared
                ' by several verses is shown once.
                If Checksubject <> Replace(Trim(myrst.Fields("subject").Value), "\n", " ") Then
                    Checksubject = Trim(myrst.Fields("subject").Value)
                    Checksubject = Replace(Checksubject, "\n", " ")
                    Dim SubjectSE1 As New System.Windows.Documents.Run(vbCrLf + Checksubject + vbCrLf)
                    SubjectSE1.Foreground = System.Windows.Media.Brushes.Blue
                    SubjectSE1.FontSize = "18"
                    SubjectSE1.FontWeight = FontWeights.Bold
                    para.Inlines.Add(SubjectSE1)
                End If
            End If

            ' The verse number becomes a red link named "V" plus the number, such as "V7", and
            ' clicking it calls Addreference.
            Dim hprun = New System.Windows.Documents.Run(Str(myrst.Fields("Verse").Value))
            Dim hyperl As New System.Windows.Documents.Hyperlink(hprun)
            hyperl.Foreground = System.Windows.Media.Brushes.Red
            hyperl.Name = Trim("V" & Trim(myrst.Fields("Verse").Value.ToString))
            AddHandler hyperl.Click, AddressOf Addreference
            para.Inlines.Add(hyperl)

            ' Verse2 is only rendered when the record has one, as a second link after the verse
            ' number.
            If Len(myrst.Fields("Verse2").Value.ToString) = 0 Then

            Else
                Dim hprun2 As New System.Windows.Documents.Run(myrst.Fields("Verse2").Value)
                hprun2.Foreground = System.Windows.Media.Brushes.Red
                Dim hyperl2 As New System.Windows.Documents.Hyperlink(hprun2)
                hyperl2.Foreground = System.Windows.Media.Brushes.Red
                ' A Name must be a valid identifier, so the link is named after the first verse of
                ' the range: a Verse2 of "5 - 6", for example, becomes "V5".
                Dim hyperstring = Replace(myrst.Fields("Verse2").Value.ToString, " ", "")
                hyperstring = Split(hyperstring, "-")(0)
                hyperl2.Name = Trim("V" & Trim(hyperstring))
                para.Inlines.Add(hyperl2)
                AddHandler hyperl2.Click, AddressOf Addreference
            End If
            ' sqlstring is reused here to hold the verse text, because the query was already sent
            ' when the recordset was opened. Right-to-left translations pass their text through
            ' PersianChar.ChangeWord first.
            If CheckFolderandFile.biblefilename(Tab).lan = "r" Then
                sqlstring = PersianChar.ChangeWord(myrst.Fields("scripture").Value) + (vbCrLf)
            Else
                sqlstring = myrst.Fields("scripture").Value + (vbCrLf)
            End If
            ' Trim strips only spaces, so the trailing line break stays and each verse ends its
            ' own line. The three leading spaces separate the text from the verse number.
            Dim hprun3 As New System.Windows.Documents.Run("   " & Trim(sqlstring))

            para.Inlines.Add(hprun3)

            myrst.MoveNext()
        Next
        ' With no records, the loop adds nothing, and the same paragraph is restyled as a large
        ' centred red notice holding a not-found message.
        If myrst.RecordCount = 0 Then
            para.TextAlignment = TextAlignment.Center
            para.Foreground = Brushes.Red
            para.FontSize = 28
            para.FontFamily = New System.Windows.Media.FontFamily("B Nazanin")
            Select Case BibleChapterandVerseInfo.Booknumber
                Case Is <= 39
                    para.Inlines.Add("متن مورد نظر اين كتاب، در اين ترجمه يافت نشد" + vbCrLf)
                Case Is >= 40
                    para.Inlines.Add("متن مورد نظر اين كتاب، در اين ترجمه يافت نشد" + vbCrLf)
            End Select

        End If
        senderTag.Blocks.Add(para)

        ' The recordset is closed before its connection, and EncryptFile.unlock is called on the
        ' same file path after both are closed.
        myrst.Close()
        mycon.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Tab).FileName)

        Dim creditParagraph As New System.Windows.Documents.Paragraph()
        creditParagraph.TextAlignment = TextAlignment.Center
        creditParagraph.Foreground = Brushes.Navy
        creditParagraph.FontSize = 12
        creditParagraph.FlowDirection = System.Windows.FlowDirection.LeftToRight
        creditParagraph.FontFamily = New System.Windows.Media.FontFamily("Arial")
        Dim copyrightLine As String
        Dim persianname As String
        ' The tab's TabName picks the credit line and the link name. The link name is set on
        ' creditLink and is what runhyperlink receives through the clicked hyperlink.
        Select Case CheckFolderandFile.biblefilename(Tab).TabName
            Case "قدیم"
                copyrightLine = "The Holy Bible in Persian (Standard Version), Copyright © 2012 by Elam Ministries. (سازمان ايلام)" & vbCrLf
                persianname = "Elam"
            Case "مژده"
                copyrightLine = "The Holy Bible: Today's Persian Version (TPV), Copyright © 2012 United Bible Societies. (انجمن‌هاي متحد كتاب مقدس)" & vbCrLf
                persianname = "Anjoman"
            Case "دری"
                copyrightLine = "The Dari Bible / Afghan Dari Contemporary Translation (DBA), Copyright © 2012 United Bible Societies. (انجمن‌هاي متحد كتاب مقدس)" & vbCrLf
                persianname = "Anjoman"
            Case "استاندارد جديد"
                copyrightLine = "The New Standard Version in Persian Translation (NSVP), Copyright © 2012 Kanoneketab. (كانون كتاب مقدس)" & vbCrLf
                persianname = "Kanoneketab"
            Case "هزاره‌نو"
                copyrightLine = "The New Millennium Version (NMV), Copyright © 2012 by Elam Ministries. (سازمان ايلام)" & vbCrLf
                persianname = "Elam"
            Case "تفسیری"
                copyrightLine = "The Persian Living Bible (Contemporary Version), Copyright © 2012 Biblica. (انجمن بین‌المللی کتاب مقدس)" & vbCrLf
                persianname = "Biblica"
        End Select
        Dim hLM As New System.Windows.Documents.Run(copyrightLine)
        Dim creditLink As New System.Windows.Documents.Hyperlink(hLM)
        creditLink.Foreground = System.Windows.Media.Brushes.Navy
        creditLink.Name = Trim(persianname)
        AddHandler creditLink.Click, AddressOf runhyperlink
        creditLink.TextDecorations = Nothing
        creditParagraph.Inlines.Add(creditLink)
        senderTag.Blocks.Add(creditParagraph)

        ' The bottom bar repeats the top chapter bar and uses the same handler, so the reader can
        ' move chapters from either end of the text.
        Dim bottomChapterLinks As New System.Windows.Documents.Paragraph

        For chap = 1 To BibleChapterandVerseInfo.ChapterCount(BibleChapterandVerseInfo.Booknumber)
            Dim Hprun5 As New System.Windows.Documents.Run(Str(chap) & " ")
            Dim hyperlm5 As New System.Windows.Documents.Hyperlink(Hprun5)
            hyperlm5.Name = Trim("V" & Trim(Str(chap)))
            If chap = BibleChapterandVerseInfo.Bookchapter Then
                hyperlm5.Foreground = System.Windows.Media.Brushes.White
                hyperlm5.Background = System.Windows.Media.Brushes.Black
                hyperlm5.FontSize = "14"
            Else
                hyperlm5.Foreground = System.Windows.Media.Brushes.Red
                hyperlm5.Background = System.Windows.Media.Brushes.White

                hyperlm5.FontSize = "12"
            End If
            hyperlm5.ToolTip = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber) + " فصل " + Str(chap)
            hyperlm5.TextDecorations = Nothing
            AddHandler hyperlm5.Click, AddressOf loadtopbottom

            bottomChapterLinks.Inlines.Add(hyperlm5)
        Next
        bottomChapterLinks.LineHeight = 1
        senderTag.Blocks.Add(bottomChapterLinks)
        ' FirstBlock is still the top chapter bar, so it is set right to left again once every
        ' block has been added.
        senderTag.Blocks.FirstBlock.FlowDirection = System.Windows.FlowDirection.RightToLeft

        ' After rendering, the note for the current position is loaded and the quick-access boxes
        ' show the current book, chapter and verse. Focus then moves to the chapter box.
        txtNote.Text = Note.LoadNote()

        FastAccessBook.Text = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber)
        FastAccessChapter.Text = BibleChapterandVerseInfo.Bookchapter
        FastAccessVerse.Text = BibleChapterandVerseInfo.Versenumber
        FastAccessChapter.Focus()

    End Sub
    ''' <summary>
    ''' Handles clicks on chapter links from either bar. Any exception is caught and ignored, so a
    ''' failed step leaves the view as far as it got.
    ''' </summary>
    Sub loadtopbottom(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try

            Dim info As System.Windows.Documents.Hyperlink = sender

            Dim navigatool As String = info.Name
            ' A link name such as "V12" splits into an empty string and "12", so temp(1) is the
            ' chapter number. A new chapter always starts at verse 1.
            Dim temp() = navigatool.Split("V"c)

            BibleChapterandVerseInfo.Bookchapter = temp(1)
            BibleChapterandVerseInfo.Versenumber = 1
            Dim tab As Byte = TabDocReader.giveTab()
            ' A Byte compared with Nothing is compared with 0, so a result of 0 from giveTab falls
            ' back to tab 1.
            If tab = Nothing Then
                tab = 1
            End If

            ' The tab is 1-based and fd is 0-based. AddVerse clears and rebuilds fd(tab - 1), so
            ' LoadMarkup and the later steps run after that rebuild.
            AddVerse(fd(tab - 1))
            LoadMarkup(tab, BibleChapterandVerseInfo.Booknumber, BibleChapterandVerseInfo.Bookchapter)
            fd(tab - 1).Focus()
            Global.Brariren.RecentBook.SaveRecent()
            titlebar()
            Addreferenceforfiesttime()
            ' The parallel pane is cleared and rebuilt only while its tab is selected.
            If ParallelCompare.IsSelected Then
                TextParallel.Blocks.Clear()
                showparallel()
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
