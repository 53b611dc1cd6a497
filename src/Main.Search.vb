' Searches the verses of the chosen Bible translation, which is stored in a Jet database file, and
' shows each match as a line of text in the SearchResults document with a clickable reference.
' Search builds one SELECT from the terms in strsrch, the book range in Az and Ta, and a column
' picked from the translation's tab name and the subject flag. It appends one paragraph of results
' and leaves the count in searchcount, which CheckNextNumber copies into the SearchPan tooltip.
' The two CheckBoxSubject handlers keep checkSubjectforsearch in step with the checkbox, and
' Search reads that flag. seacrhstrfield rewrites the stored subject column with removestr, and
' HighLightText colours a TextRange through a TextEffect.
Imports Microsoft.Win32
Imports Exocortex.DSP
Imports Brariren.PersianChar
Imports System.Windows.Media
Imports System.Data.OleDb
Imports System.Windows.Threading
Imports Brariren.Main
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.RibbonBar
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports ADODB
Imports System.Windows
Partial Public Class Main
    Inherits System.Windows.Window

''' <summary>
''' Runs the whole search in one pass: prepare and open the file, build the SQL, read the rows,
''' write the results paragraph, then add a footer paragraph. Any exception ends in the Catch block,
''' which closes the connection and refreshes the tooltip but does not report the error.
''' </summary>
Public Sub Search()
        Dim ChangeScripture As Boolean
        Dim cc As Byte
        ' Declared outside the Try so the Catch block can check its state and close it.
        Dim mycon As ADODB.Connection = New ADODB.Connection()
        Try
            searchcount = 0
            Dim currenttab As Byte = If(TabDocReader.tabcount = 0, 1, TabDocReader.tabcount)
            Dim connetionstring As String
            Dim myrs As ADODB.Recordset = New Recordset()
            Dim sqlsearch As String = String.Empty
            ' EncryptFile.unlock is called on the file before Jet opens it. The connection string
            ' below builds the same path from the same Tarjome.SelectedIndex, so both must stay in
            ' step.
            EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Tarjome.SelectedIndex).FileName)
            connetionstring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Tarjome.SelectedIndex).FileName
            mycon.Open(connetionstring)
            Dim searchfield As String = "Scripture"
            Dim srch(5) As String
            ' For the listed translation tab names the query matches against the "srch" column,
            ' and for other translations against Scripture itself. When the subject flag is set,
            ' Subject is searched instead.
            If checkSubjectforsearch = False Then
                Select Case CheckFolderandFile.biblefilename(Tarjome.SelectedIndex).TabName
                    Case "قدیم"
                        searchfield = "srch"
                    Case "مژده"
                        searchfield = "srch"
                    Case "هزاره‌نو"
                        searchfield = "srch"
                    Case "تفسیری"
                        searchfield = "srch"
                    Case "دری"
                        searchfield = "srch"
                    Case "پشتو"
                        searchfield = "srch"
                    Case "استاندارد جديد"
                        searchfield = "srch"
                    Case Else
                        searchfield = "Scripture"
                End Select
            ElseIf checkSubjectforsearch = True Then
                searchfield = "Subject"
            End If

            ' Reading the checkbox directly makes a checked box force a Subject search whatever
            ' the flag above produced.
            If CheckBoxSubject.IsChecked = True Then
                searchfield = "Subject"

            End If

            ' cc is the number of terms minus one, so strsrch with bounds 0 to 2 gives cc = 2 and
            ' three ANDed LIKE clauses. An empty array gives -1, which cannot be stored in a Byte,
            ' so control goes to Catch.
            cc = UBound(strsrch) - LBound(strsrch)
            Select Case cc
                Case 0
                    ' Style 0 wraps the term in % and turns its inner spaces into %, so "in the
                    ' beginning" becomes "%in%the%beginning%" and matches those words in that
                    ' order with anything between them.
                    If SearchStyle.SelectedIndex = 0 Then
                        srch(0) = "%" & strsrch(0) & "%"
                        srch(0) = Replace(srch(0), " ", "%")
                        ' The book bounds come from selectbooknumber_FA of the Az and Ta texts.
                        ' Single quotes in the pattern are doubled so they stay inside the Jet
                        ' string literal. Rows are ordered by book, chapter and verse.
                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and (" & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' ) order by book , chapter , verse "
                    Else
                        ' Any other style pads the term with spaces ("% term %"), so it matches
                        ' only where a space stands on both sides of it.
                        srch(0) = "% " & strsrch(0) & " %"
                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and (" & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' ) order by book , chapter , verse "


                    End If
                Case 1
                    If SearchStyle.SelectedIndex = 0 Then
                        srch(0) = "%" & strsrch(0) & "%"
                        srch(0) = Replace(srch(0), " ", "%")

                        srch(1) = "%" & strsrch(1) & "%"
                        srch(1) = Replace(srch(1), " ", "%")
                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and ( " & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(1)), "'", "''") & "' ) order by book , chapter , verse "

                    Else
                        ' In the padded style with several terms, the terms are not ANDed; the
                        ' full SearchTXT text, passed through removestr, is used as one phrase.
                        srch(0) = "% " & removestr(SearchTXT.Text) & " %"
                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and (" & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' ) order by book , chapter , verse "

                    End If
                Case 2
                    If SearchStyle.SelectedIndex = 0 Then
                        srch(0) = "%" & strsrch(0) & "%"
                        srch(0) = Replace(srch(0), " ", "%")

                        srch(1) = "%" & strsrch(1) & "%"
                        srch(1) = Replace(srch(1), " ", "%")

                        srch(2) = "%" & strsrch(2) & "%"
                        srch(2) = Replace(srch(2), " ", "%")

                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and ( " & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(1)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(2)), "'", "''") & "' ) order by book , chapter , verse "

                    Else
                        srch(0) = "% " & removestr(SearchTXT.Text) & " %"
                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and (" & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' ) order by book , chapter , verse "

                    End If

                Case 3
                    If SearchStyle.SelectedIndex = 0 Then
                        srch(0) = "%" & strsrch(0) & "%"
                        srch(0) = Replace(srch(0), " ", "%")

                        srch(1) = "%" & strsrch(1) & "%"
                        srch(1) = Replace(srch(1), " ", "%")

                        srch(2) = "%" & strsrch(2) & "%"
                        srch(2) = Replace(srch(2), " ", "%")
                        srch(3) = "%" & strsrch(3) & "%"
                        srch(3) = Replace(srch(3), " ", "%")

                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and ( " & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(1)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(2)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(3)), "'", "''") & "' ) order by book , chapter , verse "

                    Else
                        srch(0) = "% " & removestr(SearchTXT.Text) & " %"
                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and (" & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' ) order by book , chapter , verse "

                    End If
                ' With five or more terms only strsrch(0) to strsrch(4) are used, and any further
                ' terms are ignored.
                Case Is >= 4
                    If SearchStyle.SelectedIndex = 0 Then
                        srch(0) = "%" & strsrch(0) & "%"
                        srch(0) = Replace(srch(0), " ", "%")

                        srch(1) = "%" & strsrch(1) & "%"
                        srch(1) = Replace(srch(1), " ", "%")

                        srch(2) = "%" & strsrch(2) & "%"
                        srch(2) = Replace(srch(2), " ", "%")
                        srch(3) = "%" & strsrch(3) & "%"
                        srch(3) = Replace(srch(3), " ", "%")
                        srch(4) = "%" & strsrch(4) & "%"
                        srch(4) = Replace(srch(4), " ", "%")
                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and ( " & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(1)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(2)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(3)), "'", "''") & "' and  " & searchfield & " LIKE '" & Replace(Trim(srch(4)), "'", "''") & "' ) order by book , chapter , verse "

                    Else
                        srch(0) = "% " & removestr(SearchTXT.Text) & " %"
                        sqlsearch = " SELECT *  FROM  Bible where ( Book between " & Trim(selectbooknumber_FA(Az.Text)) & " AND " & Trim(selectbooknumber_FA(Ta.Text)) & " ) and (" & searchfield & " LIKE '" & Replace(Trim(srch(0)), "'", "''") & "' ) order by book , chapter , verse "

                    End If
            End Select

            ' A keyset cursor is used because ADO then reports a real RecordCount, which bounds
            ' the loop below; a forward-only cursor would report -1.
            myrs.Open(sqlsearch, mycon, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            Dim px As Paragraph = New Paragraph
            searchcount = 0
            For itemp As Integer = 1 To myrs.RecordCount
                ' Str puts a leading space before a positive number, so the third match is
                ' labelled " 3  ".
                Dim myrunver As Run = New Run(Str(itemp) & "  ")
                myrunver.Foreground = Brushes.Black
                myrunver.FontSize = "12"
                px.Inlines.Add(myrunver)

                Dim myheader As String = NameBook_Fa_Short(myrs.Fields("book").Value) & " " & Str(myrs.Fields("chapter").Value) & ": " & Str(myrs.Fields("Verse").Value)
                Dim t As Run = New Run(myheader)
                Dim htermpal As Hyperlink = New Hyperlink(t)
                ' The name holds book, chapter and verse, so book 43, chapter 3, verse 16 gives
                ' "v43v3v16". The leading "v" is needed because a WPF element name cannot start
                ' with a digit.
                htermpal.Name = Trim("v") & Trim(myrs.Fields("Book").Value) & "v" & CInt(myrs.Fields("Chapter").Value) & "v" & CInt(myrs.Fields("Verse").Value)

                AddHandler htermpal.Click, AddressOf refrenceload
                htermpal.Foreground = Brushes.Red
                ' Clearing TextDecorations removes the hyperlink's default underline.
                htermpal.TextDecorations = Nothing

                htermpal.FontSize = "14"
                px.Inlines.Add(htermpal)

                ' The text shown always comes from the Scripture column, even when the match was
                ' made on srch or Subject.
                Dim myrun As Run = New Run("  " & ChangeWord(myrs.Fields("Scripture").Value))
                myrun.Foreground = Brushes.Black
                myrun.FontSize = "16"

                px.Inlines.Add(myrun)


                px.Inlines.Add(New LineBreak)
                myrs.MoveNext()
                searchcount = searchcount + 1

            Next
            ' With no matches the loop does not run, and this message is the only content of the
            ' paragraph.
            If myrs.RecordCount = 0 Then
                Dim w As String = "متاسفانه برای عبارت مورد نظر شما، آیه‌ای پیدا نشد"
                Dim mymargin As Run = New Run(w)
                mymargin.Foreground = Brushes.Black
                mymargin.FontSize = "16"

                px.Inlines.Add(mymargin)
                px.Inlines.Add(New LineBreak)
            End If

            ' All matches go into one paragraph appended to SearchResults; blocks already in the
            ' document are not removed here.
            SearchResults.Blocks.Add(px)
            CheckNextNumber()
            ' CheckNextNumber has just updated the tooltip directly. Queuing it again at Normal
            ' priority repeats the update after work already waiting on the dispatcher.
            SearchResults.Dispatcher.BeginInvoke(DispatcherPriority.Normal, New Nextdelegate(AddressOf CheckNextNumber))
            myrs.Close()
            mycon.Close()
            EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Tarjome.SelectedIndex).FileName)
            ' A centred, left-to-right Arial footer is added after the results. Its link is named
            ' BrarirenSoftware and handled by runhyperlink.
            Dim px2 As Paragraph = New Paragraph
            px2.TextAlignment = TextAlignment.Center
            px2.Foreground = Brushes.Navy
            px2.FontSize = 12
            px2.FlowDirection = FlowDirection.LeftToRight

            px2.FontFamily = New System.Windows.Media.FontFamily("Arial")
            Dim mymargin2 As Run = New Run("Brariren Bible Search, Copyright © 2005 - 2013, All rights reserved www.scripture-search.example")
            Dim mysofwareurl As Hyperlink = New Hyperlink(mymargin2)
            mysofwareurl.TextDecorations = Nothing
            mysofwareurl.Foreground = Brushes.Navy
            mysofwareurl.TextDecorations = Nothing
            mysofwareurl.Name = Trim("BrarirenSoftware")
            AddHandler mysofwareurl.Click, AddressOf runhyperlink
            px2.Inlines.Add(mysofwareurl)
            SearchResults.Blocks.Add(px2)

        Catch ex As Exception
            ' The tooltip refresh is queued even on failure. The connection is closed only if Open
            ' succeeded, since closing a connection that is not open would itself throw.
            SearchResults.Dispatcher.BeginInvoke(DispatcherPriority.Normal, New Nextdelegate(AddressOf CheckNextNumber))
            If mycon.State = ObjectStateEnum.adStateOpen Then mycon.Close()
            Dim currenttab1 As Byte = If(TabDocReader.tabcount = 0, 1, TabDocReader.tabcount)
            EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Tarjome.SelectedIndex).FileName)

        End Try
    End Sub
    ''' <summary>
    ''' Copies searchcount into the SearchPan tooltip. Both branches set the same text. On Error
    ''' Resume Next discards any failure, so a call through the dispatcher cannot raise an error.
    ''' </summary>
    Public Sub CheckNextNumber()
        On Error Resume Next
        If searchcount = 0 Then
            SearchPan.ToolTip = "آیه یاب - تعداد آیات:" & Str(searchcount)
        Else
            SearchPan.ToolTip = "آیه یاب - تعداد آیات:" & Str(searchcount)
        End If
    End Sub
    ''' <summary>
    ''' Opens the translation that belongs to TabDocReader.giveTab, where a result of 0 or 1 both
    ''' select biblefilename(0). It then walks every row in book, chapter and verse order and saves
    ''' its subject after passing it through removestr.
    ''' </summary>
    Public Sub seacrhstrfield()
        Dim currenttab As Byte = If(TabDocReader.giveTab() = 0, 1, TabDocReader.giveTab)
        Dim mycon As ADODB.Connection = New ADODB.Connection()
        Dim connetionstring As String
        Dim myrs As ADODB.Recordset = New Recordset()
        Dim mysql As String = String.Empty
        connetionstring = String.Empty
        connetionstring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & System.AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(currenttab - 1).FileName
        mycon.Open(connetionstring)

        mysql = " SELECT * FROM  Bible order by book , chapter , verse "
        ' A keyset cursor with optimistic locking gives a usable RecordCount and lets each row be
        ' changed with Update.
        myrs.Open(mysql, mycon, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        For i = 1 To myrs.RecordCount
            myrs.Fields("subject").Value = removestr(myrs.Fields("subject").Value)
            ' Each row is written back before MoveNext, so every row is saved as soon as it
            ' changes.
            myrs.Update()
            myrs.MoveNext()
        Next
        myrs.Close()
        mycon.Close()
    End Sub


    ''' <summary>
    ''' Both handlers set the flag from IsChecked rather than from the event that fired, so either
    ''' event leaves checkSubjectforsearch matching the checkbox.
    ''' </summary>
    Private Sub CheckBoxSubject_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CheckBoxSubject.Checked
        If CheckBoxSubject.IsChecked = True Then
            checkSubjectforsearch = True
        Else
            checkSubjectforsearch = False
        End If
    End Sub

    Private Sub CheckBoxSubject_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CheckBoxSubject.Unchecked
        If CheckBoxSubject.IsChecked = True Then
            checkSubjectforsearch = True
        Else
            checkSubjectforsearch = False
        End If
    End Sub


    ''' <summary>
    ''' Builds a TextEffect whose foreground is the given brush and positions it relative to the
    ''' content start of the element that contains the range's start. It then attaches the effect to
    ''' every visual target that TextEffectResolver finds between the range's start and end. If that
    ''' parent is neither an Inline nor a Block, the positions stay at their defaults.
    ''' </summary>
    Public Shared Function HighLightText(ByVal range As TextRange, ByVal brush As Brush) As TextEffect
        ' Create the text effect object, highlighting with the specified brush
        Dim effect As New TextEffect
        effect.Foreground = brush

        ' Next, determine if the range has a "Run" or "Block" parent
        ' and setup the text effect accordingly
        If TypeOf range.Start.Parent Is Inline Then
            ' Highlight an inline run
            Dim run As Inline = TryCast(range.Start.Parent, Inline)
            ' GetOffsetToPosition toward an earlier position is negative, so Math.Abs turns it
            ' into a distance. A range starting 5 symbols into the run gives -5, which becomes
            ' PositionStart 5, and PositionCount is likewise the symbol distance from start to
            ' end.
            effect.PositionStart = Math.Abs(range.Start.GetOffsetToPosition(run.ContentStart))
            effect.PositionCount = Math.Abs(range.[End].GetOffsetToPosition(range.Start))
        ElseIf TypeOf range.Start.Parent Is Block Then
            ' Highlight a block element
            Dim block As Block = TryCast(range.Start.Parent, Block)
            effect.PositionStart = Math.Abs(range.Start.GetOffsetToPosition(block.ContentStart))
            effect.PositionCount = Math.Abs(range.[End].GetOffsetToPosition(range.Start))
        End If

        ' Apply the text effect to the text range and
        ' have the TextEffectResolver find all the targets
        Dim targets() As TextEffectTarget = TextEffectResolver.Resolve(range.Start, range.[End], effect)
        ' Enable all the text effect targets
        For Each target As TextEffectTarget In targets
            ' Enable attaches the effect to each resolved target so the highlight is drawn; the
            ' effect is returned to the caller.
            target.Enable()
        Next
        ' Finally return the text effect
        Return effect
    End Function
End Class
