Imports ADODB
Imports System.IO
Imports Telerik.Windows.Controls
Imports System.Data.OleDb

Public Class ImportNote

    Private Sub BrowsForImportFile_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BrowsForImportFile.Click

        Dim bpg As New System.Windows.Forms.OpenFileDialog()

        With bpg
            .Filter = "Export files (*.exp)|*.exp|All files (*.*)|*.*"
            .FilterIndex = 1
            .Title = "Open File Dialog"
        End With

        If bpg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim enc As String = ""
            Try

                If replace.IsChecked Then


                    ' Only Yes continues; No leaves without the success message.
                    Dim msg As Byte = CByte(MsgBox("با انتخاب این گزینه تمامی یادداشت‌های نوشته شده توسط شما از بین خواهند رفت. آیا مطمئن هستید از انجام این عملیات؟", CType(MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle), "نرم‌افزار مژده"))
                    Select Case msg
                        Case MsgBoxResult.Yes
                            EncryptFile.unlock(bpg.FileName)
                            Try
                                AddexpTonote(bpg.FileName, True)
                            Finally
                                EncryptFile.unlock(bpg.FileName)
                            End Try
                        Case MsgBoxResult.No
                            Exit Sub
                    End Select
                End If

                ' One of the two options is always checked (adding is the default), so the
                ' success message below follows an import.
                If notReplace.IsChecked Then
                    EncryptFile.unlock(bpg.FileName)
                    Try
                        AddexpTonote(bpg.FileName, False)
                    Finally
                        EncryptFile.unlock(bpg.FileName)
                    End Try
                End If

                MsgBox("درخواست شما با موفقیت انجام شد", CType(MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle), "نرم‌افزار مژده")

            Catch ex As Exception
                ' The notes read before the failure stay imported; the user learns what stopped it.
                MsgBox(ex.Message, CType(MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxRtlReading, MsgBoxStyle), "Brariren")
            End Try
        End If
        bpg.Dispose()
        bpg = Nothing

    End Sub

    ''' <summary>
    ''' Merges every row of the file at path into the local notes table, one chapter at a time.
    ''' result True overwrites a matching chapter; False appends the imported note below a
    ''' separator.
    ''' </summary>
    Sub AddexpTonote(ByVal path As String, ByVal result As Boolean)
        Dim myconSource As ADODB.Connection = New ADODB.Connection
        Dim myconDest As ADODB.Connection = New ADODB.Connection
        Dim myconnection As String
        Dim myDestCommand As ADODB.Recordset = New ADODB.Recordset
        Dim mysrcCommand As ADODB.Recordset = New ADODB.Recordset

        Dim strSQL As String = String.Empty
        myconnection = String.Empty
        'Note
        EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat")
        myconnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat"
        ' myconSource is the local Note.dat, which receives rows; myconDest is the chosen import
        ' file, which is read.
        Try
            myconSource.Open(myconnection)

            myconnection = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" & path
            myconDest.Open(myconnection)

            strSQL = " SELECT *  FROM  Bible  "
            ' A keyset cursor is needed so RecordCount gives the real row count that bounds the
            ' loop below.
            mysrcCommand.Open(strSQL, myconDest, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            For i As Integer = 1 To mysrcCommand.RecordCount
                ' Matching is by Book and Chapter only, so the imported Verse replaces the local
                ' one; if several local rows match, only the first is changed.
                strSQL = " SELECT *  FROM  Bible where ( Book =" & CLng(mysrcCommand.Fields("Book").Value) & ")" & " And " & "( Chapter =" & CLng(mysrcCommand.Fields("Chapter").Value) & ")"
                myDestCommand.Open(strSQL, myconSource, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                If myDestCommand.RecordCount = 0 Then

                    myDestCommand.AddNew()
                    myDestCommand.Fields("Book").Value = mysrcCommand.Fields("Book").Value
                    myDestCommand.Fields("Chapter").Value = mysrcCommand.Fields("Chapter").Value
                    myDestCommand.Fields("Verse").Value = mysrcCommand.Fields("Verse").Value
                    myDestCommand.Fields("Note").Value = mysrcCommand.Fields("Note").Value

                    myDestCommand.Update()
                Else
                    If result Then

                        myDestCommand.Fields("Book").Value = mysrcCommand.Fields("Book").Value
                        myDestCommand.Fields("Chapter").Value = mysrcCommand.Fields("Chapter").Value
                        myDestCommand.Fields("Verse").Value = mysrcCommand.Fields("Verse").Value
                        myDestCommand.Fields("Note").Value = mysrcCommand.Fields("Note").Value

                        myDestCommand.Update()
                    Else

                        myDestCommand.Fields("Book").Value = mysrcCommand.Fields("Book").Value
                        myDestCommand.Fields("Chapter").Value = mysrcCommand.Fields("Chapter").Value
                        myDestCommand.Fields("Verse").Value = mysrcCommand.Fields("Verse").Value
                        ' Local "A" and imported "B" become "A", CR, ten dashes, CR, "B".
                        myDestCommand.Fields("Note").Value = myDestCommand.Fields("Note").Value + vbCr + "----------" + vbCr + mysrcCommand.Fields("Note").Value

                        myDestCommand.Update()
                    End If
                End If
                mysrcCommand.MoveNext()
                ' The recordset must be closed before it is reopened with the next chapter's query.
                myDestCommand.Close()

            Next
            mysrcCommand.Close()
        Finally
            ' Both files are closed and Note.dat is scrambled again even when the import fails;
            ' the caller scrambles the import file again and reports the error.
            If myconSource.State = ADODB.ObjectStateEnum.adStateOpen Then myconSource.Close()

            If myconDest.State = ADODB.ObjectStateEnum.adStateOpen Then myconDest.Close()


            EncryptFile.unlock(System.AppDomain.CurrentDomain.BaseDirectory & "brariren\data\Note.dat")
        End Try

    End Sub
End Class
