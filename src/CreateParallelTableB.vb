Imports System.Windows.Controls
Imports System.Windows.Forms
Imports System.Threading
''' <summary>
''' Builds the side-by-side chapter text on its own thread, one translation after another.
''' </summary>
Module CreateParallelTableB

    Dim Mythreadparallel As Thread
    Dim MyThreadDelegate_CreateParallelTable As New System.Threading.ThreadStart(AddressOf CreateParallelTable)

    ''' <summary>
    ''' Every call starts a new STA background thread. IsBackground means closing the app does not
    ''' wait for it.
    ''' </summary>
    Public Sub CreateParallelTableb(ByVal Counttab As Byte)

        Mythreadparallel = New Thread(MyThreadDelegate_CreateParallelTable)
        Mythreadparallel.SetApartmentState(ApartmentState.STA)
        Mythreadparallel.IsBackground = True

        Mythreadparallel.Start()

    End Sub


    ''' <summary>
    ''' Book, chapter and verse are read once at the start into this run's own variables, so edits
    ''' or another run started meanwhile do not change what this run prints.
    ''' </summary>
    Private Sub CreateParallelTable()
        Dim myNumparallelBook, myNumparallelChapter As String
        Dim myNumparallelverse As String
        Try
            Dim verseText, bookNumber, bookName, verseNumber, chapterNumber, par1namebook As String


            Dim extraTranslationCount As Byte


            Dim VNumber As Byte
            myNumparallelBook = winmain.FastAccessBook.Text
            myNumparallelChapter = winmain.FastAccessChapter.Text
            myNumparallelverse = winmain.FastAccessVerse.Text

            extraTranslationCount = winmain.SortArrayParallel()


            ' Translation 0 is always printed first. The extra ones, 1 to extraTranslationCount,
            ' follow in order.
            For VNumber = 1 To NumberOfVerse(SaveandLoad.windowsRegistersReader, CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter)


                ' Each verse takes five separate reads, one per column code 0–4, before the verse
                ' is written to TextParallel.
                verseText = readerverse2(0, SaveandLoad.windowsRegistersReader, _
                      CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                bookNumber = readerverse2(1, SaveandLoad.windowsRegistersReader, _
                      CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                bookName = readerverse2(4, SaveandLoad.windowsRegistersReader, _
                     CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)
                chapterNumber = readerverse2(2, SaveandLoad.windowsRegistersReader, _
                      CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)
                verseNumber = readerverse2(3, SaveandLoad.windowsRegistersReader, _
                       CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                TextboxParalleManualy(SaveandLoad.windowsRegistersReader, winmain.Dispatcher, winmain.TextParallel, verseText, bookNumber, bookName, _
                                verseNumber, chapterNumber, CheckFolderandFile.biblefilename(0).color, CheckFolderandFile.biblefilename(0).TabName, CheckFolderandFile.biblefilename(0).BibleInfo, CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook)


            Next


            ' A count of 0 skips this loop, leaving only translation 0.
            For i As Byte = 1 To extraTranslationCount

                With CheckFolderandFile.biblefilename(i)
                    For VNumber = 1 To NumberOfVerse(SaveandLoad.windowsRegistersReader, CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter)

                        verseText = readerverse2(0, SaveandLoad.windowsRegistersReader, _
                              CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                        bookNumber = readerverse2(1, SaveandLoad.windowsRegistersReader, _
                              CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                        bookName = readerverse2(4, SaveandLoad.windowsRegistersReader, _
                             CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)
                        chapterNumber = readerverse2(2, SaveandLoad.windowsRegistersReader, _
                              CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)
                        verseNumber = readerverse2(3, SaveandLoad.windowsRegistersReader, _
                               CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                        TextboxParalleManualy(SaveandLoad.windowsRegistersReader, winmain.Dispatcher, winmain.TextParallel, verseText, bookNumber, bookName, _
                                        verseNumber, chapterNumber, CheckFolderandFile.biblefilename(i).color, CheckFolderandFile.biblefilename(i).TabName, CheckFolderandFile.biblefilename(i).BibleInfo, CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook)


                    Next


                End With

            Next


        Catch ex As Exception
            ' Any error ends the run, so translations not yet printed are left out.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The number of a book given by its Persian name (the fast-access box holds NameBook_Fa
    ''' whatever the language), or by its number.
    ''' </summary>
    Private Function BookOf(ByVal book As String) As Byte
        If IsNumeric(book) Then Return CByte(book)
        Return BibleChapterandVerseInfo.selectbooknumber_FA(Trim(book))
    End Function

    ''' <summary>
    ''' Opens the translation file at address, reads the verses of the chapter (only the given
    ''' verse when verse is not 0) and hands them to work; the file is locked again after.
    ''' </summary>
    Private Function ReadChapter(ByVal lan As String, ByVal address As String, ByVal book As String, ByVal chapter As String, ByVal verse As Integer, ByVal work As Func(Of ADODB.Recordset, Object)) As Object
        Dim cn As New ADODB.Connection
        Dim rs As New ADODB.Recordset
        Dim cmd As New ADODB.Command
        EncryptFile.unlock(address)
        Try
            cn.Open("PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & address)
            cmd.ActiveConnection = cn
            cmd.CommandText = " SELECT * FROM  Bible where ( Book = ? ) And ( Chapter = ? ) And ( ? = 0 Or Verse = ? ) order by verse "
            For Each value As Integer In {BookOf(book), Val(chapter), verse, verse}
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, value))
            Next
            rs.Open(cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            Return work(rs)
        Finally
            If cn.State = ADODB.ObjectStateEnum.adStateOpen Then cn.Close()
            EncryptFile.unlock(address)
        End Try
    End Function

    ''' <summary>
    ''' How many verses the chapter has in the translation file at address.
    ''' </summary>
    Public Function NumberOfVerse(ByVal lan As String, ByVal address As String, ByVal book As String, ByVal chapter As String) As Integer
        Return ReadChapter(lan, address, book, chapter, 0, Function(rs) rs.RecordCount)
    End Function

    ''' <summary>
    ''' One column of a verse: 0 its text, 1 its book number, 2 its chapter, 3 its verse, 4 its
    ''' book's name; "" when the translation lacks the verse.
    ''' </summary>
    Public Function readerverse2(ByVal column As Long, ByVal lan As String, ByVal address As String, ByVal book As String, ByVal chapter As String, ByVal verse As Integer) As String
        Return ReadChapter(lan, address, book, chapter, verse, Function(rs)
                                                                  If rs.RecordCount = 0 Then Return ""
                                                                  If column = 4 Then Return If(lan = "1", NameBook_EN(rs.Fields("Book").Value), NameBook_Fa(rs.Fields("Book").Value))
                                                                  Return CStr(rs.Fields({"Scripture", "Book", "Chapter", "Verse"}(column)).Value)
                                                              End Function)
    End Function

    ''' <summary>
    ''' Adds one verse of one translation to the compare text on the window's thread: reference and
    ''' text, in the translation's colour when it has one, its name and details as the tooltip.
    ''' </summary>
    Public Sub TextboxParalleManualy(ByVal lan As String, ByVal dispatcher As System.Windows.Threading.Dispatcher, ByVal text As System.Windows.Documents.FlowDocument, ByVal ans As String, ByVal rank As String, ByVal namebook As String, ByVal verse As String, ByVal chapter As String, ByVal color As String, ByVal tabname As String, ByVal bibleinfo As String, ByVal address As String, ByVal book As String)
        dispatcher.Invoke(Sub()
                              Dim para As New System.Windows.Documents.Paragraph(New System.Windows.Documents.Run(namebook & " " & chapter & ":" & verse & "   " & ans))
                              If color <> "" Then para.Foreground = New System.Windows.Media.BrushConverter().ConvertFromString(color)
                              para.ToolTip = tabname & " - " & bibleinfo
                              text.Blocks.Add(para)
                          End Sub)
    End Sub

End Module
