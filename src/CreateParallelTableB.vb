Imports System.Windows.Controls
Imports System.Windows.Forms
Imports System.Threading
''' <summary>
''' Builds the side-by-side chapter text on its own thread, one translation after another.
''' </summary>
Module CreateParallelTableB

    Dim Mythreadparallel As Thread
    Dim MyThreadDelegate_CreateParallelTable As New System.Threading.ThreadStart(AddressOf CreateParallelTable)

    Dim myNumparallelBook, myNumparallelChapter As String
    Dim myNumparallelverse As String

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
    ''' Book, chapter and verse are read once at the start, so edits made during a run do not change
    ''' what that run prints.
    ''' </summary>
    Private Sub CreateParallelTable()
        Try
            Dim Textparallel1ans, Textparallel1rank, Textparallel1namebook, Textparallel1verse, Textparallel1chapter, par1namebook As String


            Dim countNumparallelCombox As Byte


            myNumparallelBook = FastAccessBook.Text
            myNumparallelChapter = FastAccessChapter.Text
            myNumparallelverse = FastAccessVerse.Text

            countNumparallelCombox = sortArrayparallel()


            ' Translation 0 is always printed first. The extra ones, 1 to countNumparallelCombox,
            ' follow in order.
            For VNumber = 1 To NumberOfVerse(CStr(SaveandLoad.windowsRegistersReader), CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter)


                ' Each verse takes five separate reads, one per column code 0–4, before the verse
                ' is written to TextParallel.
                Textparallel1ans = readerverse2(CLng(0), CStr(SaveandLoad.windowsRegistersReader), _
                      CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                Textparallel1rank = readerverse2(CLng(1), CStr(SaveandLoad.windowsRegistersReader), _
                      CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                Textparallel1namebook = readerverse2(CLng(4), CStr(SaveandLoad.windowsRegistersReader), _
                     CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)
                Textparallel1chapter = readerverse2(CLng(2), CStr(SaveandLoad.windowsRegistersReader), _
                      CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)
                Textparallel1verse = readerverse2(CLng(3), CStr(SaveandLoad.windowsRegistersReader), _
                       CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                TextboxParalleManualy(CStr(SaveandLoad.windowsRegistersReader), Dispatcher, TextParallel, Textparallel1ans, Textparallel1rank, Textparallel1namebook, _
                                Textparallel1verse, Textparallel1chapter, CStr(CheckFolderandFile.biblefilename(0).color), CheckFolderandFile.biblefilename(0).TabName, CheckFolderandFile.biblefilename(0).BibleInfo, CheckFolderandFile.biblefilename(0).AddressBible, myNumparallelBook)


            Next


            ' A count of 0 skips this loop, leaving only translation 0.
            For i As Byte = 1 To countNumparallelCombox

                With CheckFolderandFile.biblefilename(i)
                    For VNumber = 1 To NumberOfVerse(CStr(SaveandLoad.windowsRegistersReader), CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter)

                        Textparallel1ans = readerverse2(CLng(0), CStr(SaveandLoad.windowsRegistersReader), _
                              CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                        Textparallel1rank = readerverse2(CLng(1), CStr(SaveandLoad.windowsRegistersReader), _
                              CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                        Textparallel1namebook = readerverse2(CLng(4), CStr(SaveandLoad.windowsRegistersReader), _
                             CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)
                        Textparallel1chapter = readerverse2(CLng(2), CStr(SaveandLoad.windowsRegistersReader), _
                              CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)
                        Textparallel1verse = readerverse2(CLng(3), CStr(SaveandLoad.windowsRegistersReader), _
                               CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook, myNumparallelChapter, VNumber)

                        TextboxParalleManualy(CStr(SaveandLoad.windowsRegistersReader), Dispatcher, TextParallel, Textparallel1ans, Textparallel1rank, Textparallel1namebook, _
                                        Textparallel1verse, Textparallel1chapter, CStr(CheckFolderandFile.biblefilename(i).color), CheckFolderandFile.biblefilename(i).TabName, CheckFolderandFile.biblefilename(i).BibleInfo, CheckFolderandFile.biblefilename(i).AddressBible, myNumparallelBook)


                    Next


                End With

            Next


        Catch ex As Exception
            ' Any error ends the run, so translations not yet printed are left out.
            MsgBox(ex.Message)
        End Try

    End Sub



End Module
