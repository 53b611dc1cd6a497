' Fills the main window's commentary panel and its parallel comparison panel. When the commentary
' tree selection changes, addcommentarytext opens the chosen entry's Jet database through ADODB
' and reads every row for the current book and chapter, ordered by verse. It adds one paragraph
' per row, with an optional red verse label, and sets the text direction from the entry's lan
' field. The parallel button rebuilds the parallel table from the count that SortArrayParallel
' returns.
Imports ADODB
Imports System.Timers
Imports Telerik.Windows.Controls
Imports System.Windows.Threading
Imports System.IO.Compression
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Media



Partial Public Class Main
    Inherits System.Windows.Window

    Private Sub Comentarytree_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles Comentarytree.SelectionChanged
        Try
            ' The selected index picks the entry in CheckFolderandFile.Commentaryfilename, which
            ' supplies the language, the file name and the verse-label flag.
            addcommentarytext(Comentarytree.SelectedContainer.Index)
        Catch ex As Exception
            ' If reading the selected index throws, the first entry is shown instead.
            addcommentarytext(0)
            Exit Sub
        End Try
    End Sub

    Sub addcommentarytext(ByVal idx As Integer)
        Dim conn As New ADODB.Connection
        Try
            ' Right-to-left is the default, and only lan "r" keeps it.
            comentarynote.FlowDirection = FlowDirection.RightToLeft
            If CheckFolderandFile.Commentaryfilename(idx).lan = "r" Then
                comentarynote.FlowDirection = FlowDirection.RightToLeft
            Else

                comentarynote.FlowDirection = FlowDirection.LeftToRight
            End If

            ' Clearing first stops paragraphs from piling up across selections.
            comentarynote.Blocks.Clear()

            Dim rs As New ADODB.Recordset
            Dim dbprovider As String = String.Empty
            Dim sql As String
            Dim IntRow As Integer

            ' The same unlock call is repeated after closing and in the Catch, so it runs on both
            ' the normal and the failing path.
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(7) & "\" & CheckFolderandFile.Commentaryfilename(idx).FileName)
            dbprovider = "PROVIDER=Microsoft.Jet.OLEDB.4.0;" & "DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(7) & "\" & CheckFolderandFile.Commentaryfilename(idx).FileName
            conn.Open(dbprovider)


            ' Book and chapter come from BibleChapterandVerseInfo through CInt, and the ORDER BY
            ' puts the paragraphs in verse order.
            sql = " SELECT * FROM  Bible where ( Book =" & CInt(BibleChapterandVerseInfo.Booknumber) & ") And ( Chapter =" & CInt(BibleChapterandVerseInfo.Bookchapter) & " ) order by book , chapter , verse "
            rs.Open(sql, conn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            For IntRow = 1 To rs.RecordCount

                Dim paragerph As New Paragraph
                ' A flag of 1 adds a label, with verse2 appended directly, so verse 3 with verse2
                ' "a" gives "3a".
                If CheckFolderandFile.Commentaryfilename(idx).haveaVerse = 1 Then
                    If IsDBNull(rs.Fields("verse2").Value) Then
                        sql = rs.Fields("verse").Value
                    Else
                        sql = rs.Fields("verse").Value & rs.Fields("verse2").Value
                    End If
                    Dim verseLabelRun As New Run(sql)
                    Dim verseLink As New Hyperlink(verseLabelRun)
                    verseLink.Foreground = Brushes.Red
                    paragerph.Inlines.Add(verseLink)
                End If

                ' The two spaces separate the label from the scripture text.
                Dim Verse As New Run(" " & " " & rs.Fields("Scripture").Value)
                paragerph.Inlines.Add(Verse)
                paragerph.FontSize = 20
                comentarynote.Blocks.Add(paragerph)

                rs.MoveNext()

            Next


            rs.Close()

            conn.Close()

            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(7) & "\" & CheckFolderandFile.Commentaryfilename(idx).FileName)


        Catch ex As Exception
            ' The connection is closed only if it is open, because the failure may come before
            ' conn.Open succeeds.
            If conn.State = ADODB.ObjectStateEnum.adStateOpen Then conn.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(7) & "\" & CheckFolderandFile.Commentaryfilename(idx).FileName)
            Exit Sub

        End Try

    End Sub

    Private Sub ParallelShow_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ParallelShow.Click
        If ParallelCompare.IsSelected = True Then
            TextParallel.Blocks.Clear()
            showparallel()
        End If

        ' This runs whatever the tab state, and ElementAt(1) needs at least two blocks.
        TextParallel.Blocks.FirstBlock.FlowDirection = FlowDirection.RightToLeft
        TextParallel.Blocks.ElementAt(1).FlowDirection = FlowDirection.RightToLeft
    End Sub

    Sub showparallel()
        Dim parallelCount As Byte
        parallelCount = SortArrayParallel()
        TextParallel.Blocks.Clear()
        TextParallel.FontFamily = New System.Windows.Media.FontFamily("B Nazanin")
        TextParallel.FontSize = 18

        CreateParallelTableb(parallelCount)
        ' Printing is enabled only once the table has been built.
        PrintParallel.IsEnabled = True

    End Sub


End Class
