' Imports notes from a user-chosen export file into the local notes database, matching rows by
' book and chapter. The click handler picks the file, asks for confirmation when the replace
' option is chosen, and calls AddexpTonote with the overwrite flag. Both the import file and
' Note.dat get one EncryptFile.unlock call before they are opened and a matching call afterwards
' in a Finally block, so the pair is completed even when reading fails. Errors from either step
' surface in a single message box.
Imports ADODB
Imports System.IO
Imports Telerik.Windows.Controls
Imports System.Data.OleDb

Public Class ImportNote

    Private Sub BrowsForImportFile_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BrowsForImportFile.Click

        Dim openDialog As New System.Windows.Forms.OpenFileDialog()

        With openDialog
            .Filter = "Export files (*.exp)|*.exp|All files (*.*)|*.*"
            .FilterIndex = 1
            .Title = "Open File Dialog"
        End With

        ' Nothing happens unless the user confirms the dialog; on Cancel the dialog is only
        ' disposed.
        If openDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim enc As String = ""
            Try

                If replace.IsChecked Then


                    ' The result is converted to Byte and compared with MsgBoxResult values. Only
                    ' Yes continues; No leaves the handler before any import or success message.
                    Dim msg As Byte = CByte(MsgBox("با انتخاب این گزینه تمامی یادداشت‌های نوشته شده توسط شما از بین خواهند رفت. آیا مطمئن هستید از انجام این عملیات؟", CType(MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle), "نرم‌افزار مژده"))
                    Select Case msg
                        Case MsgBoxResult.Yes
                            ' The unlock before the import is paired with the one in Finally, so
                            ' the second call runs even when AddexpTonote throws.
                            EncryptFile.unlock(openDialog.FileName)
                            Try
                                AddexpTonote(openDialog.FileName, True)
                            Finally
                                EncryptFile.unlock(openDialog.FileName)
                            End Try
                        Case MsgBoxResult.No
                            Exit Sub
                    End Select
                End If

                ' One of the two options is always checked (adding is the default), so the
                ' success message below follows an import.
                If notReplace.IsChecked Then
                    EncryptFile.unlock(openDialog.FileName)
                    Try
                        AddexpTonote(openDialog.FileName, False)
                    Finally
                        EncryptFile.unlock(openDialog.FileName)
                    End Try
                End If

                MsgBox("درخواست شما با موفقیت انجام شد", CType(MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle), "نرم‌افزار مژده")

            Catch ex As Exception
                ' The notes read before the failure stay imported; the user learns what stopped it.
                MsgBox(ex.Message, CType(MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle), "Brariren")
            End Try
        End If
        openDialog.Dispose()
        openDialog = Nothing

    End Sub

    ''' <summary>
    ''' Merges every row of the file at path into the local notes table, one chapter at a time.
    ''' With overwrite True a matching chapter is replaced; False appends the imported note below a
    ''' separator.
    ''' </summary>
    Sub AddexpTonote(ByVal path As String, ByVal overwrite As Boolean)
        ' Two separate connections are needed because rows are read from one Jet file and written
        ' to another in the same loop.
        Dim noteConnection As ADODB.Connection = New ADODB.Connection
        Dim importConnection As ADODB.Connection = New ADODB.Connection
        Dim myconnection As String
        Dim noteRows As ADODB.Recordset = New ADODB.Recordset
        Dim importRows As ADODB.Recordset = New ADODB.Recordset

        Dim strSQL As String = String.Empty
        myconnection = String.Empty
        'Note
        EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat")
        myconnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat"
        ' Rows are read from the chosen import file and written to the local Note.dat.
        Try
            noteConnection.Open(myconnection)

            ' The connection-string variable is reused. By this point Note.dat's connection is
            ' already open, so only the import connection uses this value.
            myconnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path
            importConnection.Open(myconnection)

            strSQL = " SELECT *  FROM  Bible  "
            ' A keyset cursor gives a usable RecordCount before iteration, which bounds the For
            ' loop. An empty Bible table means zero passes and no writes.
            importRows.Open(strSQL, importConnection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            For i As Integer = 1 To importRows.RecordCount
                ' Book and Chapter go through CLng before being joined into the SQL, so only
                ' numbers reach the query text. For Book 1 and Chapter 3 the filter reads "( Book
                ' =1) And ( Chapter =3)".
                strSQL = " SELECT *  FROM  Bible where ( Book =" & CLng(importRows.Fields("Book").Value) & ")" & " And " & "( Chapter =" & CLng(importRows.Fields("Chapter").Value) & ")"
                noteRows.Open(strSQL, noteConnection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                ' An empty match means this chapter has no local note yet, so a new row is added
                ' whatever the overwrite flag says.
                If noteRows.RecordCount = 0 Then

                    noteRows.AddNew()
                    noteRows.Fields("Book").Value = importRows.Fields("Book").Value
                    noteRows.Fields("Chapter").Value = importRows.Fields("Chapter").Value
                    noteRows.Fields("Verse").Value = importRows.Fields("Verse").Value
                    noteRows.Fields("Note").Value = importRows.Fields("Note").Value

                    noteRows.Update()
                Else
                    If overwrite Then

                        ' Only the cursor's current row, the first match, is changed. The imported
                        ' note replaces the local text.
                        noteRows.Fields("Book").Value = importRows.Fields("Book").Value
                        noteRows.Fields("Chapter").Value = importRows.Fields("Chapter").Value
                        noteRows.Fields("Verse").Value = importRows.Fields("Verse").Value
                        noteRows.Fields("Note").Value = importRows.Fields("Note").Value

                        noteRows.Update()
                    Else

                        noteRows.Fields("Book").Value = importRows.Fields("Book").Value
                        noteRows.Fields("Chapter").Value = importRows.Fields("Chapter").Value
                        noteRows.Fields("Verse").Value = importRows.Fields("Verse").Value
                        ' The notes are joined with a dashed separator line. With local "A" and
                        ' imported "B" the result is "A", a carriage return, ten dashes, another
                        ' carriage return, then "B".
                        noteRows.Fields("Note").Value = noteRows.Fields("Note").Value + vbCr + "----------" + vbCr + importRows.Fields("Note").Value

                        noteRows.Update()
                    End If
                End If
                importRows.MoveNext()
                ' The per-chapter recordset is closed every pass so the same object can be opened
                ' again with the next chapter's query.
                noteRows.Close()

            Next
            importRows.Close()
        Finally
            ' Both files are closed and Note.dat is scrambled again even when the import fails;
            ' the caller scrambles the import file again and reports the error.
            If noteConnection.State = ADODB.ObjectStateEnum.adStateOpen Then noteConnection.Close()

            ' The state check avoids calling Close on a connection whose Open failed.
            If importConnection.State = ADODB.ObjectStateEnum.adStateOpen Then importConnection.Close()


            EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat")
        End Try

    End Sub
End Class
