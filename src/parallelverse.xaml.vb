' Shows verses from one of several translation database files: the user picks a translation, a
' book, a chapter and a verse range, and can step through the text by verse or by chapter. Every
' database read follows the same pattern. EncryptFile.unlock is called on the file, a Jet OLE DB
' connection is opened through ADODB, the query runs, the connection closes, and unlock is called
' again, so each open sits between a pair of calls. MaxVersefinder keeps the fields MaxChapter and
' Maxverse in step with the chosen book and chapter. The step buttons, key handlers and tooltips
' read those fields, so it must run before they are used. filldata then reads the chosen verses
' into the VerseText document.
Imports ADODB
Imports System.IO
Imports System.Windows.Controls


Partial Public Class parallelverse
    Inherits System.Windows.Window

''' <summary>
''' Verse count of the chapter and chapter count of the book as of the last MaxVersefinder call.
''' Only MaxVersefinder writes them, so they stay stale until it runs again.
''' </summary>
Dim Maxverse As Byte
Dim MaxChapter As Byte

    ''' <summary>
    ''' Finds rows in the book list file whose BookSearch contains the trimmed text and puts a
    ''' BookName from the result into the book box, so text matching part of a BookSearch value
    ''' becomes a listed name. Apostrophes are doubled so that one inside a name doesn't end the SQL
    ''' literal. With no match, RecordCount is 0, the loop doesn't run and the typed text stays.
    ''' </summary>
    Function FillBookmarkBook(ByVal str As String)
        ' A failing step is skipped and the next one runs, so the closing unlock is still reached
        ' when the open or query fails.
        On Error Resume Next
        Dim cnn As New Connection()
        Dim sqlprovider As String
        Dim rs As New Recordset
        Dim strSQL As String = String.Empty
        Dim i As Integer
        sqlprovider = String.Empty
        '.........embeding file................
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
        sqlprovider = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat"
        ' ....reading file........
        cnn.Open(sqlprovider, "", "", ConnectOptionEnum.adConnectUnspecified)


        strSQL = " SELECT *  FROM  Info where (BookSearch  LIKE '%" & Replace(Trim(str), "'", "''") & "%' ) "
        rs.Open(strSQL, cnn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        For i = 1 To rs.RecordCount
            Bookmarktext.Text = rs.Fields("BookName").Value
        Next
        rs.Close()
        cnn.Close()
        ' Second call of the pair started before the open; it runs after Close, when the
        ' connection no longer holds the file.
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
    End Function
    ''' <summary>
    ''' Order matters here. The translation list must be filled and selected before MaxVersefinder
    ''' and filldata, which build the file path from its selection. The book, chapter and verse
    ''' boxes must also be set before them.
    ''' </summary>
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        'فراخواني فايلهاي متن ديناميك فارسي
        On Error Resume Next
        ' Each .bem file in the bible folder adds the names from its info table. The list position
        ' later picks the translation file through CheckFolderandFile.biblefilename.
        fillListbox(AppDomain.CurrentDomain.BaseDirectory & "brariren\bible\", 4, ".bem", Me.Translatelist)

        Translatelist.Text = Translatelist.Items.Item(0).ToString
        Translatelist.SelectedIndex = 0

        Dim cnn As New Connection()
        Dim sqlprovider As String
        Dim rs As New Recordset
        Dim strSQL As String = String.Empty
        Dim i As Integer
        sqlprovider = String.Empty
        '.........embeding file................
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
        sqlprovider = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat"
        ' ....reading file........
        cnn.Open(sqlprovider, "", "", ConnectOptionEnum.adConnectUnspecified)


        ' Trim(";") is just ";", so this lists each row whose BookSearch contains a semicolon, in
        ' the order the recordset returns them.
        strSQL = " SELECT *  FROM  Info where (BookSearch  LIKE '%" & Trim(";") & "%' ) "
        rs.Open(strSQL, cnn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        For i = 1 To rs.RecordCount
            ' MoveNext is needed on each pass. RecordCount is known up front because a keyset
            ' cursor reports it.
            Bookmarktext.Items.Add(rs.Fields("BookName").Value)
            rs.MoveNext()

        Next
        rs.Close()
        cnn.Close()
        EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\data\booklist.dat")
        ' The book is set before the chapter and verse. If the new text changes the selection,
        ' Bookmarktext_SelectionChanged resets both boxes to 1, and the next two lines then
        ' restore the stored values.
        Me.Bookmarktext.Text = BibleChapterandVerseInfo.NameBook_Fa(BibleChapterandVerseInfo.Booknumber)
        Me.Chapter.Text = BibleChapterandVerseInfo.Bookchapter
        Me.Verse1.Text = BibleChapterandVerseInfo.Versenumber

        MaxVersefinder()
        filldata()
        ' Str puts a leading space before a positive number, so the count stands one space after
        ' the label text.
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub
    ''' <summary>
    ''' Clears the combo box. Then, for every file in strPath whose last lenght characters equal
    ''' extension, it opens the file as a Jet database and adds the Name column of each row in its
    ''' info table. With lenght 4 and ".bem", Right returns the last four characters of the name, so
    ''' only names ending exactly in .bem match. One Connection and one Recordset are reused and
    ''' closed after each file.
    ''' </summary>
    Private Sub fillListbox(ByVal strPath As String, ByVal lenght As Byte, ByVal extension As String, ByVal List As ComboBox)
        On Error Resume Next
        List.Items.Clear()
        Dim rs As Recordset
        Dim i As Integer
        Dim strSQL As String
        Dim sqlprovider As String
        Dim strDir As New DirectoryInfo(strPath)
        Dim files() As FileInfo = strDir.GetFiles
        Dim cnn As New Connection()
        Dim file As FileInfo
        rs = New Recordset
        strSQL = String.Empty
        sqlprovider = String.Empty
        For Each file In files
            If Right(file.Name, lenght) = extension Then
                '.........embeding file................
                EncryptFile.unlock(strPath & file.Name)
                sqlprovider = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & strPath & file.Name
                ' ....reading file........
                cnn.Open(sqlprovider, "", "", ConnectOptionEnum.adConnectUnspecified)
                strSQL = "SELECT * FROM info"
                rs.Open(strSQL, cnn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                For i = 1 To rs.RecordCount
                    List.Items.Add(rs.Fields("Name").Value)
                    rs.MoveNext()

                Next
                rs.Close()
                cnn.Close()
                EncryptFile.unlock(strPath & file.Name)
                ' ....end reading file........
            End If
        Next
    End Sub
    ''' <summary>
    ''' Re-reads the counts, enables the four step buttons according to the current position, clamps
    ''' Verse1 and shows the text. Down and Up step by chapter, Right and Left by verse. At book
    ''' index 65, chapter 22, verse 21, Up and Left are turned off. At book index 0, chapter 1, Down
    ''' and Right are turned off.
    ''' </summary>
    Private Sub Plus_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Plus.Click
        On Error Resume Next
        Me.MaxVersefinder()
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
                Me.Downbtm.IsEnabled = False
                Me.Upbtm.IsEnabled = True
                Me.Leftbtm.IsEnabled = True
                Me.Rightbtm.IsEnabled = False
            Else
                Me.Downbtm.IsEnabled = True
                Me.Upbtm.IsEnabled = True
                Me.Leftbtm.IsEnabled = True
                Me.Rightbtm.IsEnabled = True
                If Val(Me.Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
                    Downbtm.IsEnabled = False
                    Upbtm.IsEnabled = True
                    Leftbtm.IsEnabled = True
                    Rightbtm.IsEnabled = False
                End If
                If Val(Me.Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
                    Downbtm.IsEnabled = True
                    Upbtm.IsEnabled = False
                    Leftbtm.IsEnabled = False
                    Rightbtm.IsEnabled = True
                End If
            End If
        End If

        ' Clamp example: with Maxverse 31, a Verse1 of 40 becomes 31; a verse within the count is
        ' left as typed.
        If Val(Verse1.Text) > Maxverse Then
            Verse1.Text = Maxverse
        End If

        filldata()
    End Sub
    ''' <summary>
    ''' Stores in MaxChapter the chapter count of the chosen book, and in Maxverse the number of
    ''' Bible rows for that book and chapter in the chosen translation. The book number comes from
    ''' selectbooknumber_FA on the trimmed book text. A result of 0 falls back to book 1.
    ''' </summary>
    Sub MaxVersefinder()
        Dim cnn As New Connection()
        Try
            Dim sqlprovider As String
            Dim rs As New Recordset
            Dim strSQL As String = String.Empty
            Dim bookname As String
            Dim booknumber As Byte
            Dim Translatenumber As Byte

            ' Both branches give the same file index: SelectedIndex 0 gives 1 and 2 gives 3. After
            ' the -1 below, biblefilename is therefore read at SelectedIndex, the same index
            ' filldata uses.
            If Translatelist.SelectedIndex = 0 Then
                Translatenumber = 1
            Else
                Translatenumber = Translatelist.SelectedIndex + 1
            End If
            '.........embeding file................
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Translatenumber - 1).FileName)

            sqlprovider = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Translatenumber - 1).FileName
            ' ....reading file........
            cnn.Open(sqlprovider, "", "", ConnectOptionEnum.adConnectUnspecified)

            bookname = Trim(Bookmarktext.Text)
            booknumber = BibleChapterandVerseInfo.selectbooknumber_FA(bookname)
            If booknumber = 0 Then
                booknumber = 1
            End If
            ' MaxChapter comes from ChapterCount rather than the file, so it is set even when the
            ' query below fails.
            MaxChapter = BibleChapterandVerseInfo.ChapterCount(booknumber)
            ' If Chapter is empty or not a number, CInt raises here after MaxChapter has already
            ' been updated. Maxverse then keeps its previous value, and the Catch closes the file
            ' and runs the closing unlock.
            strSQL = " SELECT *  FROM  Bible where ( Book = " & booknumber & ") and  ( Chapter = " & CInt(Trim(Chapter.Text)) & ")  "
            rs.Open(strSQL, cnn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Maxverse = rs.RecordCount
            rs.Close()
            cnn.Close()

            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Translatenumber - 1).FileName)

            ' ....end reading file........
        Catch ex As Exception
            ' The connection is open or not depending on where the error came from, so it is
            ' closed only when open. Translatenumber is worked out again because the Try block's
            ' variable isn't in scope here.
            If cnn.State = ObjectStateEnum.adStateOpen Then cnn.Close()
            Dim Translatenumber As Byte
            If Translatelist.SelectedIndex = 0 Then
                Translatenumber = 1
            Else
                Translatenumber = Translatelist.SelectedIndex + 1
            End If
            EncryptFile.unlock(AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(Translatenumber - 1).FileName)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the verses Verse1 to Verse2 (Verse1 alone while Verse2 is empty or smaller) of the
    ''' chosen book and chapter, read from the translation chosen in the list.
    ''' </summary>
    Private Sub filldata()
        filldata(Translatelist, Bookmarktext, Chapter, Verse1, Verse2, VerseText)
    End Sub
    ''' <summary>
    ''' Friend and Shared, it works only from the controls passed in and reads neither MaxChapter
    ''' nor Maxverse, so any matching set of boxes and a document can use it.
    ''' </summary>
    Friend Shared Sub filldata(translate As ComboBox, book As ComboBox, chapter As TextBox, verse1 As TextBox, verse2 As TextBox, text As System.Windows.Documents.FlowDocument)
        Dim file As String = AppDomain.CurrentDomain.BaseDirectory & "brariren\" & CheckFolderandFile.folderpath(0) & "\" & CheckFolderandFile.biblefilename(translate.SelectedIndex).FileName
        Dim booknumber As Byte = BibleChapterandVerseInfo.selectbooknumber_FA(Trim(book.Text))
        If booknumber = 0 Then booknumber = 1
        ' The document is cleared before the read, so a failed read leaves it empty instead of
        ' showing the previous verses.
        text.Blocks.Clear()
        EncryptFile.unlock(file)
        Try
            Dim cnn As New Connection()
            Dim cmd As New Command
            Dim rs As New Recordset
            cnn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & file)
            cmd.ActiveConnection = cnn
            ' Parameters are positional. They must be appended in the order of the four ? marks:
            ' book, chapter, first verse, last verse.
            cmd.CommandText = " SELECT *  FROM  Bible where ( Book = ? ) and ( Chapter = ? ) and ( Verse between ? and ? ) order by Verse "
            ' The last verse is the larger of Verse1 and Verse2, and Val of an empty box is 0.
            ' Verse1 5 with Verse2 empty gives 5 to 5, a single verse. Verse2 9 gives 5 to 9, and
            ' Verse2 3 gives 5 to 5. Each value becomes an Integer for its adInteger parameter.
            For Each value As Integer In {booknumber, Val(chapter.Text), Val(verse1.Text), Math.Max(Val(verse1.Text), Val(verse2.Text))}
                cmd.Parameters.Append(cmd.CreateParameter("", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 4, value))
            Next
            rs.Open(cmd, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            For i = 1 To rs.RecordCount
                ' Each verse becomes its own paragraph, written as the number, a dash and the
                ' text.
                text.Blocks.Add(New System.Windows.Documents.Paragraph(New System.Windows.Documents.Run(rs.Fields("Verse").Value & " - " & rs.Fields("Scripture").Value)))
                rs.MoveNext()
            Next
            rs.Close()
            cnn.Close()
        Catch ex As Exception
        End Try
        ' Read errors are swallowed above; this unlock sits outside the Try, so it runs whether or
        ' not the read succeeded.
        EncryptFile.unlock(file)
    End Sub
    ''' <summary>
    ''' Empties only the shown text; the book, chapter and verse boxes keep their values.
    ''' </summary>
    Private Sub Clear_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Clear.Click
        On Error Resume Next
        Me.VerseText.Blocks.Clear()
        Me.Bookmarktext.Focus()
    End Sub
    ''' <summary>
    ''' Steps back one chapter; from chapter 1 it moves to the previous book in the list and that
    ''' book's last chapter. Example: chapter 1 of the book at index 3 drops to 0, so the book at
    ''' index 2 is chosen. MaxVersefinder reads that book's chapter count and Chapter is set to it.
    ''' Verse1 then returns to 1 and the range end is cleared.
    ''' </summary>
    Private Sub Downbtm_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Downbtm.Click
        On Error Resume Next
        Me.Chapter.Text = Val(Me.Chapter.Text) - 1            'اگر باب عدد یکی کمتر نشود
        If Val(Me.Chapter.Text) < 1 Then
            Me.Bookmarktext.Text = Bookmarktext.Items.Item(Bookmarktext.SelectedIndex - 1)
            ' Runs between the book change and the chapter assignment so that MaxChapter belongs
            ' to the new book.
            MaxVersefinder()
            Me.Chapter.Text = MaxChapter
        End If
        If Val(Me.Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
            Downbtm.IsEnabled = False
            Upbtm.IsEnabled = True
        Else
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = True
            Leftbtm.IsEnabled = True
            Rightbtm.IsEnabled = True

        End If
        If Val(Verse1.Text) = 1 And Val(Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
            Me.Downbtm.IsEnabled = False
            Me.Upbtm.IsEnabled = True
            Me.Leftbtm.IsEnabled = True
            Me.Rightbtm.IsEnabled = False
        End If
        Me.Verse1.Text = 1
        Me.Verse2.Text = ""
        filldata()

    End Sub
    ''' <summary>
    ''' Steps back one verse; from verse 1 it moves to the last verse of the previous chapter. From
    ''' chapter 1 it moves to the last verse of the previous book's last chapter. Example: verse 1
    ''' of chapter 4 gives verse 0, so Chapter becomes 3 and MaxVersefinder supplies that chapter's
    ''' verse count for Verse1.
    ''' </summary>
    Private Sub Rightbtm_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Rightbtm.Click
        On Error Resume Next
        ' 'اگر آیه عدد یکی کمتر نشود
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
                    ' Changing the book may reset Chapter through SelectionChanged. The chapter is
                    ' therefore set afterwards to the previous book's chapter count, using list
                    ' index + 1 as the book number, so that MaxVersefinder reads Maxverse for that
                    ' last chapter.
                    Bookmarktext.Text = Bookmarktext.Items.Item(Bookmarktext.SelectedIndex - 1)
                    Verse1.Text = 1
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
                ' Refreshes the counts for the final position so later steps compare against the
                ' chapter now shown.
                Me.MaxVersefinder()
            End If

            If Val(Me.Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
                Downbtm.IsEnabled = False
                Upbtm.IsEnabled = True
            End If
            If Val(Me.Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
                Downbtm.IsEnabled = True
                Upbtm.IsEnabled = False

            End If


        End If
        ' A verse range isn't kept across a step; only the single verse in Verse1 is shown.
        Me.Verse2.Text = ""
        filldata()
    End Sub
    ''' <summary>
    ''' Steps forward one verse. Past the chapter's last verse it goes to verse 1 of the next
    ''' chapter, and past the book's last chapter to chapter 1, verse 1 of the next book. Example:
    ''' Maxverse 20 and Verse1 20 gives 21, which is over 20, so Chapter goes up by one and Verse1
    ''' becomes 1.
    ''' </summary>
    Private Sub Leftbtm_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Leftbtm.Click
        On Error Resume Next
        Me.MaxVersefinder()
        Me.Verse1.Text = Val(Me.Verse1.Text) + 1            'اگر آیه عدد یکی کمتر نشود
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
        If Val(Me.Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = False

        End If
        ' Maxverse is the count for the chapter shown before the step, read at the top.
        If Val(Verse1.Text) > Maxverse Then

            Chapter.Text = Val(Chapter.Text) + 1
            If Val(Chapter.Text) > MaxChapter Then
                Verse1.Text = 1
                Chapter.Text = 1
                Bookmarktext.Text = Bookmarktext.Items.Item(Bookmarktext.SelectedIndex + 1)
                ' After the book change, this call makes MaxChapter and Maxverse refer to the new
                ' book and its first chapter.
                MaxVersefinder()

            Else
                MaxVersefinder()
                Verse1.Text = 1
            End If
            Me.MaxVersefinder()
        End If
        If Val(Me.Chapter.Text) = 1 And Bookmarktext.SelectedIndex = 0 Then
            Downbtm.IsEnabled = False
            Upbtm.IsEnabled = True

        End If
        If Val(Me.Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
            Downbtm.IsEnabled = True
            Upbtm.IsEnabled = False

        End If
        Me.Verse2.Text = ""
        filldata()
    End Sub
    ''' <summary>
    ''' Steps forward one chapter and resets to verse 1; past the last chapter it moves to chapter 1
    ''' of the next book. The test uses MaxChapter from the last MaxVersefinder call, so that call
    ''' must have been made for the book shown.
    ''' </summary>
    Private Sub Upbtm_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Upbtm.Click
        On Error Resume Next
        Me.Chapter.Text = Val(Me.Chapter.Text) + 1            'اگر آیه عدد یکی کمتر نشود
        If Val(Me.Chapter.Text) > MaxChapter Then
            Me.Bookmarktext.Text = Bookmarktext.Items.Item(Bookmarktext.SelectedIndex + 1)
            MaxVersefinder()
            Me.Chapter.Text = 1
        End If

        If Val(Me.Chapter.Text) = 22 And Bookmarktext.SelectedIndex = 65 Then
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
        Me.Verse1.Text = 1
        Me.Verse2.Text = ""
        filldata()
    End Sub
    ''' <summary>
    ''' Selecting all the text lets the first key replace the old number. The counts and tooltips
    ''' are refreshed for the position now shown.
    ''' </summary>
    Private Sub Chapter_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Chapter.GotFocus
        Chapter.SelectAll()
        Me.MaxVersefinder()
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub

    Private Sub Verse1_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Verse1.GotFocus
        Verse1.SelectAll()
        Me.MaxVersefinder()
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub
    Private Sub Verse2_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Verse2.GotFocus
        Verse2.SelectAll()
    End Sub
    Private Sub Bookmarktext_DropDownClosed(sender As System.Object, e As System.EventArgs) Handles Bookmarktext.DropDownClosed
        Me.MaxVersefinder()
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub
    ''' <summary>
    ''' FillBookmarkBook runs first to turn typed text into a listed name, so MaxVersefinder looks
    ''' up the resolved book.
    ''' </summary>
    Private Sub Bookmarktext_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Bookmarktext.LostFocus
        FillBookmarkBook(Bookmarktext.Text)
        Me.MaxVersefinder()
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub
    Private Sub Bookmarktext_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Bookmarktext.GotFocus
        ' Dropping the range end makes the next display show only the verse in Verse1.
        Verse2.Text = ""
    End Sub
    ''' <summary>
    ''' Checked after every key: a chapter above the book's count is cut to the last chapter and the
    ''' verse is reset. Example: a book with 5 chapters and 9 typed gives Chapter 5, Verse1 1,
    ''' Verse2 empty.
    ''' </summary>
    Private Sub Chapter_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Chapter.KeyUp
        Me.MaxVersefinder()
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
        If Val(Chapter.Text) > MaxChapter Then
            Chapter.Text = MaxChapter
            Verse1.Text = 1
            Me.Verse2.Text = ""
        End If

    End Sub

    Private Sub Chapter_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Chapter.LostFocus
        Me.MaxVersefinder()
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
    End Sub

    ''' <summary>
    ''' A new book always starts at chapter 1, verse 1. The counts are read before that reset, from
    ''' the chapter text still in the box.
    ''' </summary>
    Private Sub Bookmarktext_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles Bookmarktext.SelectionChanged
        Me.MaxVersefinder()
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
        Me.Chapter.Text = 1
        Me.Verse1.Text = 1
    End Sub

    ''' <summary>
    ''' After every key, a verse above the chapter's verse count is cut down to that count and the
    ''' range end is cleared.
    ''' </summary>
    Private Sub Verse1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Verse1.KeyUp
        Me.MaxVersefinder()
        Me.Chapter.ToolTip = " تعداد باب‌های این کتاب" & Str(MaxChapter)
        Me.Verse1.ToolTip = " تعداد آیه‌های این باب " & Str(Maxverse)
        If Val(Verse1.Text) > Maxverse Then
            Verse1.Text = Maxverse
            Verse2.Text = ""
        End If
    End Sub

End Class
