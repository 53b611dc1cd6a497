Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Threading
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Interop
Imports System.IO


Partial Public Class ExportNote
    Inherits System.Windows.Window


#Region "load form"

    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        'check book info written in file to array
        BibleChapterandVerseInfo.BibleBookInfo()
        'read book info from note database to listbox note
        ReadExportNote()


    End Sub
#End Region

#Region "read book from note.mdb array"

    Private Sub ReadExportNote()
        ListNote.Items.Clear()


        Dim cnconections As New ADODB.Connection
        Dim rsfillbook As New ADODB.Recordset
        Dim sqlstatment As String = String.Empty
        Dim constringConection As String = String.Empty

        EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat")

        Try
            constringConection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat"
            cnconections.Open(constringConection)
            sqlstatment = " SELECT DISTINCT Book  FROM  Bible"
            ' A keyset cursor makes RecordCount exact; a forward-only cursor would report
            ' -1 and the loop would never run.
            rsfillbook.Open(sqlstatment, cnconections, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


            For i As Integer = 1 To rsfillbook.RecordCount

                ' Books are listed by name, and Distinctnote turns the chosen names back into
                ' numbers, so NameBook_Fa and selectbooknumber_FA must map both ways.
                ListNote.Items.Add(BibleChapterandVerseInfo.NameBook_Fa(rsfillbook.Fields("Book").Value))

                rsfillbook.MoveNext()


            Next
            rsfillbook.Close()
        Catch ex As Exception
            ' A busy or unreadable file leaves the list empty.
        Finally
            If cnconections.State = ADODB.ObjectStateEnum.adStateOpen Then cnconections.Close()
            ' The same unlock call made before opening the connection is made again after closing
            ' it, on every path; every method that opens Note.dat here keeps that pairing.
            EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat")
        End Try


    End Sub
#End Region

    Private Sub CheckBoxNote_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CheckBoxNote.Checked

        ' The selection stays as it is, but while this is checked, the export ignores it and
        ' copies every note.
        ListNote.IsEnabled = False
    End Sub

    Private Sub CheckBoxNote_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CheckBoxNote.Unchecked
        ListNote.IsEnabled = True
    End Sub



    Private Sub ExportNoteButton_Click(sender As Object, e As RoutedEventArgs) Handles ExportNoteButton.Click


        'export the selected book into a mdb file
        If NameofNoteAuthor.Text <> "" Then
            Dim fbd As New Forms.FolderBrowserDialog


            fbd.Description = "لطفا مسیر مورد نظر برای ذخیره کردن فایل تولید شده توسط برنامه را انتخاب کنید"

            Dim dr As Forms.DialogResult = fbd.ShowDialog()

            If dr = Forms.DialogResult.OK Then

                Dim browse = fbd.SelectedPath
                ' A root folder such as C:\ already ends in a backslash, so one is added only when
                ' missing; the file names below are appended directly.
                If Not browse.EndsWith("\") Then browse &= "\"


                If CheckBoxNote.IsChecked = True Then
                    'copy note.mdb to into selected path
                    My.Computer.FileSystem.CopyFile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat", browse & "note.exp", True)
                    'decrypt path of note that copy to selected path
                    EncryptFile.unlock(browse & "note.exp")
                    'add name of note author in exported note
                    addNametoNote(browse & "note.exp")

                    EncryptFile.unlock(browse & "note.exp")
                Else
                    'copy note.mdb to into selected path
                    My.Computer.FileSystem.CopyFile(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat", browse & "note.exp", True)
                    'decrypt path of note that copy to selected path
                    EncryptFile.unlock(browse & "note.exp")
                    'delete all records in exported note
                    DeleteRecordofNote(browse & "note.exp")
                    'copy notes of selected books into exported note
                    Distinctnote(browse & "note.exp")
                    'add name of note author in exported note
                    addNametoNote(browse & "note.exp")
                    EncryptFile.unlock(browse & "note.exp")
                End If
                MsgBox("درخواست شما با موفقیت انجام شد", MsgBoxStyle.MsgBoxRtlReading + MsgBoxStyle.MsgBoxRight, "نرم‌افزار مژده")

            End If

        Else
            ' Only an empty name is blocked; a name made of spaces passes.
            MsgBox("لطفا نام خود را وارد کنید ", MsgBoxStyle.MsgBoxRtlReading + MsgBoxStyle.MsgBoxRight, "نرم‌افزار مژده")
            NameofNoteAuthor.Focus()
            Exit Sub
        End If

    End Sub

    'delete all records in exported note
    Private Sub DeleteRecordofNote(path As String)

        Dim cnconections As New ADODB.Connection
        Dim rsdeleterecord As New ADODB.Recordset
        Dim sqlstatment As String = String.Empty
        Dim constring As String = String.Empty


        constring = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path
        cnconections.Open(constring)
        sqlstatment = " Delete *  FROM  Bible"
        rsdeleterecord.Open(sqlstatment, cnconections, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        cnconections.Close()
    End Sub

    'copy notes of selected books from note.mdb into exported note
    Private Sub Distinctnote(path As String)
        Dim cnconections As New ADODB.Connection
        Dim exportConnection As New ADODB.Connection


        Dim noteRows As New ADODB.Recordset
        Dim exportRows As New ADODB.Recordset
        Dim sqlstatment As String = String.Empty

        Dim constringConection As String = String.Empty


        EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat")


        Try
            constringConection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat"
            cnconections.Open(constringConection)

            constringConection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path
            exportConnection.Open(constringConection)


            For Each selecteditems As Object In ListNote.SelectedItems

                Dim selitm As String = TryCast(selecteditems, String)

                ' The book number goes into the SQL unquoted, so selectbooknumber_FA must return a
                ' number.
                sqlstatment = " SELECT *   FROM  Bible where ( Book =" & BibleChapterandVerseInfo.selectbooknumber_FA(Trim(selitm)) & ")"
                noteRows.Open(sqlstatment, cnconections, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


                sqlstatment = " SELECT *  FROM  Bible  "

                ' Reopened for each book; AddNew appends, so notes from earlier books stay.
                exportRows.Open(sqlstatment, exportConnection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                For i As Integer = 1 To noteRows.RecordCount


                    exportRows.AddNew()

                    ' Only these four columns are copied; any other column in a new row keeps its
                    ' default.
                    exportRows.Fields("Book").Value = noteRows.Fields("Book").Value
                    exportRows.Fields("Chapter").Value = noteRows.Fields("Chapter").Value
                    exportRows.Fields("Verse").Value = noteRows.Fields("Verse").Value
                    exportRows.Fields("Note").Value = noteRows.Fields("Note").Value
                    exportRows.Update()

                    noteRows.MoveNext()


                Next
                noteRows.Close()
                exportRows.Close()


            Next
        Finally
            ' Closed and scrambled again on every path, as ReadExportNote does.
            If cnconections.State = ADODB.ObjectStateEnum.adStateOpen Then cnconections.Close()
            If exportConnection.State = ADODB.ObjectStateEnum.adStateOpen Then exportConnection.Close()
            EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat")
        End Try

    End Sub

    'add name of note author in exported note
    Private Sub addNametoNote(path As String)

        Dim cnconections As New ADODB.Connection

        Dim exportRows As New ADODB.Recordset

        Dim sqlstatment As String = String.Empty

        Dim constringConection As String = String.Empty



        constringConection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path
        cnconections.Open(constringConection)


        sqlstatment = " SELECT *  FROM  Bible"
        exportRows.Open(sqlstatment, cnconections, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        For i As Integer = 1 To exportRows.RecordCount


            ' The note is wrapped as header, CR, ten dashes, CR, old note, CR, ten dashes, using
            ' CR alone with no line feed. The date and time follow the current culture. Every row
            ' is stamped, so this must run only once on a fresh copy.
            exportRows.Fields("Note").Value = " این متن توسط آقای " & NameofNoteAuthor.Text & " در تاریخ " & Today.Date & " - " & TimeOfDay & " آماده شده و برای شما ارسال شده‌ است. " & Microsoft.VisualBasic.Chr(13) & "----------" & Microsoft.VisualBasic.Chr(13) & exportRows.Fields("Note").Value & Microsoft.VisualBasic.Chr(13) & "----------"

            exportRows.Update()

            exportRows.MoveNext()


        Next
        exportRows.Close()


        cnconections.Close()


    End Sub

End Class
