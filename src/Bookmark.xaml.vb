' Lets the user pick a translation, book, chapter and verse, and shows the matching text through
' parallelverse.filldata. The book list, the translation list and the verse counts come from Jet
' databases opened through ADODB. Each access is bracketed by EncryptFile.unlock calls, one before
' the connection opens and one after it closes. MaxVersefinder fills the shared fields MaxChapter
' and Maxverse for the book and chapter currently typed in, and most handlers call it before they
' clamp against those fields or rewrite the count tooltips. The four arrow buttons step the verse
' or chapter forward or back, cross into the next or previous book at either end, and switch
' themselves on or off at the first and last positions.
Imports System
Imports System.Windows
Imports System.Windows.Shapes
Imports System.Windows.Documents
Imports System.Data.OleDb.OleDbConnection
Imports System.IO
Imports System.Security.Cryptography
Imports Telerik.Windows.Controls
Imports System.Windows.Controls
Partial Public Class Bookmark
    ''' <summary>
    ''' Verse count of the current chapter, set by MaxVersefinder. As a Byte it holds only 0 to 255;
    ''' a larger row count raises an overflow, which lands in MaxVersefinder's Catch.
    ''' </summary>
    Dim Maxverse As Byte
    ''' <summary>
    ''' Chapter count of the current book, taken from BibleChapterandVerseInfo.ChapterCount in
    ''' MaxVersefinder. Leftbtm and Upbtm compare against it to decide when to move to the next
    ''' book.
    ''' </summary>
    Dim MaxChapter As Byte
    ''' <summary>
    ''' Turns free text typed into the book box into a canonical book name by matching it against
    ''' the BookSearch column. Without MoveNext, each pass of the loop writes the same current row,
    ''' so the box gets the first matching BookName. With no match, RecordCount is 0, the loop never
    ''' runs and the typed text stays.
    ''' </summary>
    Function FillBookmarkBook(ByVal str As String)
        On Error Resume Next
        Dim Conn As New ADODB.Connection
        Dim SelectCmd As String
        Dim M_con As String
        Dim rs As New ADODB.Recordset
        Dim SqlQUE As String = String.Empty
        M_con = String.Empty
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
        M_con = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat"
        Conn.Open(M_con)
        ' Doubling each single quote keeps a quote typed by the user inside the SQL string
        ' literal.
        SqlQUE = " SELECT *  FROM  Info where (BookSearch  LIKE '%" & Replace(Trim(str), "'", "''") & "%' ) "
        rs.Open(SqlQUE, Conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Dim I As Integer
        For I = 1 To rs.RecordCount
            Bookmarktext.Text = rs.Fields("BookName").Value
        Next
        rs.Close()
        Conn.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
    End Function
    ''' <summary>
    ''' The position is loaded from BibleChapterandVerseInfo before MaxVersefinder runs, because
    ''' that method reads the book name and chapter straight from the boxes. Under On Error Resume
    ''' Next, a failing step such as Items(0) on an empty translation list is skipped and loading
    ''' carries on.
    ''' </summary>
    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        On Error Resume Next
        fillListbox(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\", 4, ".bem", Translatelist)
        Translatelist.Text = Translatelist.Items(0).ToString
        Translatelist.SelectedIndex = 0
        Dim Conn As New ADODB.Connection
        Dim SelectCmd As String
        Dim M_con As String
        Dim rs As New ADODB.Recordset
        Dim SqlQUE As String = String.Empty
        M_con = String.Empty
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
        M_con = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat"
        Conn.Open(M_con)

        ' Trim(";") is just ";", so the filter keeps only Info rows whose BookSearch contains a
        ' semicolon, and their BookName values become the book list.
        SqlQUE = " SELECT *  FROM  Info where (BookSearch  LIKE '%" & Trim(";") & "%' ) "
        rs.Open(SqlQUE, Conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Dim I As Integer
        ' A keyset cursor reports a real RecordCount, so the loop runs once per row, and MoveNext
        ' advances to the next row each time.
        For I = 1 To rs.RecordCount
            Bookmarktext.Items.Add(rs.Fields("BookName").Value)
            rs.MoveNext()
        Next
        rs.Close()
        Conn.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
        Bookmarktext.Text = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber)
        Chapter.Text = BibleChapterandVerseInfo.Bookchapter
        Verse1.Text = BibleChapterandVerseInfo.Versenumber
        MaxVersefinder()
        filldata()

        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)

        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub

    ''' <summary>
    ''' Adds the Name column of every info row from every matching database file in strPath to the
    ''' given combo box. A file matches when its last lenght characters equal extension, so lenght
    ''' must be the length of extension: with 4 and ".bem", "kjv.bem" matches and "kjv.bem.bak" does
    ''' not.
    ''' </summary>
    Private Sub fillListbox(ByVal strPath As String, ByVal lenght As Byte, ByVal extension As String, ByVal List As System.Windows.Controls.ComboBox)
        On Error Resume Next
        Dim I As Integer
        List.Items.Clear()
        Dim oFileInfo As IO.FileInfo
        Dim oDirInfo As New IO.DirectoryInfo(strPath) 'Set path 
        Dim oFileInfos As IO.FileInfo() = oDirInfo.GetFiles()
        Dim Conn As New ADODB.Connection
        Dim SelectCmd As String
        Dim M_con As String
        Dim rs As New ADODB.Recordset
        Dim SqlQUE As String = String.Empty
        Dim dir As String
        Dim DirInfo As DirectoryInfo
        M_con = String.Empty
        For Each oFileInfo In oFileInfos
            If Right(oFileInfo.ToString, lenght) = extension Then
                dir = strPath
                EncryptFile.unlock(dir & oFileInfo.ToString)
                M_con = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & dir & oFileInfo.ToString
                ' One Connection object is reused for every file, which works only because it is
                ' closed at the end of each pass before the next Open.
                Conn.Open(M_con)
                SqlQUE = "SELECT * FROM info"
                rs.Open(SqlQUE, Conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                For I = 1 To rs.RecordCount
                    List.Items.Add(rs.Fields("Name").Value)
                    rs.MoveNext()
                Next
                rs.Close()
                Conn.Close()
                EncryptFile.unlock(dir & oFileInfo.ToString)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Recomputes the verse count, sets the arrow buttons for the current position, then clamps the
    ''' verse. For example, verse 40 in a chapter where Maxverse is 31 becomes 31 before filldata
    ''' runs.
    ''' </summary>
    Private Sub Plus_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Plus.Click
        On Error Resume Next
        MaxVersefinder()
        ' Book index 65, chapter 22, verse 21 is treated as the last position. There Upbtm and
        ' Leftbtm, the forward buttons, are switched off. Index 0, chapter 1, verse 1 is the first
        ' position, where Downbtm and Rightbtm are switched off.
        If Val(Verse1.Text) = 21 And Val(Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = False
            Leftbtm.IsEnabled = False
            Rightbtm.IsEnabled = True
        Else
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = True
            Leftbtm.IsEnabled = True
            Rightbtm.IsEnabled = True
            If Val(Verse1.Text) = 1 And Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
                Downbtm.IsEnabled = False
                Upbtm.IsEnabled = True
                Leftbtm.IsEnabled = True
                Rightbtm.IsEnabled = False
            Else
                Downbtm.IsEnabled = True
                Upbtm.IsEnabled = True
                Leftbtm.IsEnabled = True
                Rightbtm.IsEnabled = True
                If Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
                    Downbtm.IsEnabled = False
                    Upbtm.IsEnabled = True
                    Leftbtm.IsEnabled = True
                    Rightbtm.IsEnabled = False
                End If
                If Val(Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
                    Downbtm.IsEnabled = True
                    Upbtm.IsEnabled = False
                    Leftbtm.IsEnabled = False
                    Rightbtm.IsEnabled = True
                End If
            End If
        End If
        If Val(Verse1.Text) > Maxverse Then
            Verse1.Text = Maxverse
        End If
        filldata()
    End Sub
    ''' <summary>
    ''' Opens the selected translation's database, finds the book number from the book box text, and
    ''' sets MaxChapter from ChapterCount. Maxverse is set from the number of Bible rows for that
    ''' book and the chapter typed in the chapter box.
    ''' </summary>
    Sub MaxVersefinder()
        Dim Conn As New ADODB.Connection
        Try
            Dim rs As New ADODB.Recordset
            Dim SqlQUE As String = String.Empty

            Dim M_con As String
            Dim Table_Name As String
            Dim sel As Byte
            ' Both branches give SelectedIndex + 1, so sel - 1 is the selected position itself.
            ' For example, index 2 gives sel 3 and biblefilename(2).
            If Translatelist.SelectedIndex = 0 Then
                sel = 1
            Else
                sel = Translatelist.SelectedIndex + 1
            End If
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(sel - 1).FileName)
            M_con = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(sel - 1).FileName
            Conn.Open(M_con)
            Dim str_BookName As String = Trim(Bookmarktext.Text)
            Dim boknumber As Byte
            boknumber = BibleChapterandVerseInfo.selectbooknumber_FA(str_BookName)
            ' An unrecognised name gives 0 here, and the count falls back to book 1.
            If boknumber = 0 Then
                boknumber = 1

            End If
            MaxChapter = BibleChapterandVerseInfo.ChapterCount(boknumber)
            ' CInt throws on non-numeric chapter text. The Catch then runs and closes the file,
            ' MaxChapter already holds the new book's value, and Maxverse keeps its old one.
            SqlQUE = " SELECT *  FROM  Bible where ( Book = " & boknumber & ") and  ( Chapter = " & CInt(Trim(Chapter.Text)) & ")  "
            rs.Open(SqlQUE, Conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            ' One row per verse, so the row count of the chapter is its highest verse number.
            ' A keyset cursor gives a real RecordCount; a forward-only cursor would report
            ' -1.
            Maxverse = rs.RecordCount
            rs.Close()

            Conn.Close()
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(sel - 1).FileName)
        Catch ex As Exception
            If Conn.State = ADODB.ObjectStateEnum.adStateOpen Then Conn.Close()
            Dim sel As Byte
            If Translatelist.SelectedIndex = 0 Then
                sel = 1
            Else
                sel = Translatelist.SelectedIndex + 1
            End If
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(sel - 1).FileName)
        End Try
    End Sub
 
    ''' <summary>
    ''' The same verses as the parallel-verse window shows, for this copy of that window.
    ''' </summary>
    Private Sub filldata()
        parallelverse.filldata(Translatelist, Bookmarktext, Chapter, Verse1, Verse2, VerseText)
    End Sub
    ''' <summary>
    ''' Clears only the shown verse text and returns focus to the book box. The position boxes keep
    ''' their values.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Clear.Click
        On Error Resume Next
        VerseText.Blocks.Clear()
        Bookmarktext.Focus()
    End Sub

    ''' <summary>
    ''' Moves back one chapter and resets to verse 1. From chapter 1, the chapter becomes 0, the
    ''' previous book's name goes into the box, and the chapter is set to that book's MaxChapter.
    ''' </summary>
    Private Sub Downbtm_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Downbtm.Click
        On Error Resume Next
        Chapter.Text = Val(Chapter.Text) - 1
        If Val(Chapter.Text) < 1 Then
            ' The book text must change before MaxVersefinder, because MaxChapter is looked up
            ' from the name in the box. On the first book, index -1 raises an error that Resume
            ' Next skips.
            Bookmarktext.Text = Bookmarktext.Items(Bookmarktext.SelectedIndex - 1)
            MaxVersefinder()
            Chapter.Text = MaxChapter
        End If
        If Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
            Downbtm.IsEnabled = False
            Upbtm.IsEnabled = True
        Else
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = True
            Leftbtm.IsEnabled = True
            Rightbtm.IsEnabled = True
        End If
        If Val(Verse1.Text) = 1 And Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
            Downbtm.IsEnabled = False
            Upbtm.IsEnabled = True
            Leftbtm.IsEnabled = True
            Rightbtm.IsEnabled = False
        End If
        Verse1.Text = 1
        Verse2.Text = ""
        filldata()
    End Sub

    ''' <summary>
    ''' Moves back one verse. From verse 1 it lands on the last verse of the previous chapter, or of
    ''' the previous book. For example, chapter 5, verse 1 gives verse 0 and then chapter 4, and
    ''' Verse1 becomes the verse count of chapter 4.
    ''' </summary>
    Private Sub Rightbtm_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Rightbtm.Click
        On Error Resume Next
        Verse1.Text = Val(Verse1.Text) - 1
        If Val(Verse1.Text) = 1 And Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
            Downbtm.IsEnabled = False
            Upbtm.IsEnabled = True
            Leftbtm.IsEnabled = True
            Rightbtm.IsEnabled = False
        Else
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = True
            Leftbtm.IsEnabled = True
            Rightbtm.IsEnabled = True
            If Val(Verse1.Text) < 1 Then

                Chapter.Text = Val(Chapter.Text) - 1
                If Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
                    Downbtm.IsEnabled = False
                    Upbtm.IsEnabled = True
                End If
                If Val(Chapter.Text) < 1 Then
                    Bookmarktext.Text = Bookmarktext.Items(Bookmarktext.SelectedIndex - 1)
                    Verse1.Text = 1
                    ' The chapter box is set to a chapter count before MaxVersefinder, so its
                    ' query counts the verses of that last chapter. Verse1 then takes that count
                    ' and lands on the final verse.
                    Chapter.Text = BibleChapterandVerseInfo.ChapterCount(Bookmarktext.SelectedIndex + 1)
                    MaxVersefinder()
                    Verse1.Text = Maxverse
                    Chapter.Text = MaxChapter

                Else
                    If Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
                        Downbtm.IsEnabled = False
                        Upbtm.IsEnabled = True
                    End If
                    MaxVersefinder()
                    Verse1.Text = Maxverse
                End If
                ' Refreshes Maxverse for the position just reached, so the next click compares
                ' against the right chapter.
                MaxVersefinder()
            End If
            If Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
                Downbtm.IsEnabled = False
                Upbtm.IsEnabled = True

            End If
            If Val(Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
                Downbtm.IsEnabled = True
                Upbtm.IsEnabled = False
            End If
        End If
        Verse2.Text = ""
        filldata()
    End Sub

    ''' <summary>
    ''' Moves forward one verse. It compares against the Maxverse left by the last MaxVersefinder
    ''' call, so that value must already belong to the current chapter. For example, with Maxverse
    ''' 20, verse 20 becomes 21 and then chapter + 1, verse 1.
    ''' </summary>
    Private Sub Leftbtm_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Leftbtm.Click
        On Error Resume Next
        Verse1.Text = Val(Verse1.Text) + 1
        If Val(Verse1.Text) = 21 And Val(Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = False
            Leftbtm.IsEnabled = False
            Rightbtm.IsEnabled = True
        Else
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = True
            Leftbtm.IsEnabled = True
            Rightbtm.IsEnabled = True
        End If


        If Val(Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = False
        End If
        If Val(Verse1.Text) > Maxverse Then
            Chapter.Text = Val(Chapter.Text) + 1
            ' Past the last chapter, the position moves to chapter 1, verse 1 of the book at the
            ' next list index.
            If Val(Chapter.Text) > MaxChapter Then
                Verse1.Text = 1
                Chapter.Text = 1
                Bookmarktext.Text = Bookmarktext.Items(Bookmarktext.SelectedIndex + 1)
                MaxVersefinder()

            Else
                MaxVersefinder()
                Verse1.Text = 1
            End If
            ' Recomputes Maxverse for the new chapter or book, so the next forward step compares
            ' against it.
            MaxVersefinder()
        End If
        If Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
            Downbtm.IsEnabled = False
            Upbtm.IsEnabled = True
        End If
        If Val(Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = False
        End If
        Verse2.Text = ""
        filldata()
    End Sub

    ''' <summary>
    ''' Moves forward one chapter and resets to verse 1. Past MaxChapter it switches to the next
    ''' book in the list at chapter 1.
    ''' </summary>
    Private Sub Upbtm_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Upbtm.Click
        On Error Resume Next
        Chapter.Text = Val(Chapter.Text) + 1
        If Val(Chapter.Text) > MaxChapter Then
            Bookmarktext.Text = Bookmarktext.Items(Bookmarktext.SelectedIndex + 1)
            ' Runs after the book text changes, so MaxChapter belongs to the new book before the
            ' next click compares against it.
            MaxVersefinder()
            Chapter.Text = 1
        End If
        If Val(Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = False
        Else
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = True
            Leftbtm.IsEnabled = True
            Rightbtm.IsEnabled = True

        End If
        If Val(Verse1.Text) = 21 And Val(Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = False
            Leftbtm.IsEnabled = False
            Rightbtm.IsEnabled = True
        End If
        Verse1.Text = 1
        Verse2.Text = ""
        filldata()
    End Sub

    ''' <summary>
    ''' Selects all the text so typing replaces it, and refreshes both counts shown in the tooltips.
    ''' </summary>
    Private Sub Chapter_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Chapter.GotFocus
        Chapter.SelectAll()
        MaxVersefinder()

        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)

        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)

    End Sub
    Private Sub Verse1_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Verse1.GotFocus
        Verse1.SelectAll()
        MaxVersefinder()

        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub
    Private Sub Verse2_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Verse2.GotFocus
        Verse2.SelectAll()

    End Sub

    ''' <summary>
    ''' After a book is picked from the list, recomputes both counts for the tooltips without moving
    ''' the position.
    ''' </summary>
    Private Sub Bookmarktext_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bookmarktext.DropDownClosed
        MaxVersefinder()
        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)

        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)

    End Sub

    ''' <summary>
    ''' Resolves typed text to a listed book name first, so the counts that follow are looked up by
    ''' the canonical name.
    ''' </summary>
    Private Sub Bookmarktext_LostFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Bookmarktext.LostFocus
        FillBookmarkBook(Bookmarktext.Text)
        MaxVersefinder()
        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)

        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)

    End Sub
    ''' <summary>
    ''' Clearing Verse2 means the next filldata call receives an empty second verse box.
    ''' </summary>
    Private Sub Bookmarktext_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Bookmarktext.GotFocus
        Verse2.Text = ""
    End Sub

    ''' <summary>
    ''' Counts are refreshed on every key press and then used to clamp. For example, with MaxChapter
    ''' 50, typing 60 gives chapter 50, verse 1. MaxVersefinder ran on the typed 60, so Maxverse
    ''' reflects that value, not the clamped one.
    ''' </summary>
    Private Sub Chapter_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Chapter.KeyUp
        MaxVersefinder()
        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)

        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)

        If Val(Chapter.Text) > MaxChapter Then
            Chapter.Text = MaxChapter
            Verse1.Text = 1
            Verse2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Leaving the chapter box recomputes Maxverse for whatever chapter was finally typed, so later
    ''' verse clamps and Leftbtm steps use it.
    ''' </summary>
    Private Sub Chapter_LostFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Chapter.LostFocus
        MaxVersefinder()
        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)

        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub

    ''' <summary>
    ''' A new book always starts at chapter 1, verse 1. The counts are computed before the reset,
    ''' from the text and chapter in the boxes at that moment.
    ''' </summary>
    Private Sub Bookmarktext_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles Bookmarktext.SelectionChanged
        MaxVersefinder()
        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)

        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
        Chapter.Text = 1
        Verse1.Text = 1
    End Sub

    ''' <summary>
    ''' Clamps a typed verse to the chapter's count. For example, typing 45 where Maxverse is 31
    ''' gives 31, and the second verse box is cleared.
    ''' </summary>
    Private Sub Verse1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Verse1.KeyUp
        MaxVersefinder()
        Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)

        Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
        If Val(Verse1.Text) > Maxverse Then
            Verse1.Text = Maxverse
            Verse2.Text = ""
        End If
    End Sub
End Class
