Imports System.Windows
Class MessageWindow

    ''' <summary>
    ''' Sends the typed subject and body as one message file, only when a network is reported
    ''' available.
    ''' </summary>
    Private Sub Add_Click(sender As Object, e As RoutedEventArgs) Handles Add.Click
        If My.Computer.Network.IsAvailable Then
            Try
                Dim sentAt As String
                ' Subject and body each end in a carriage return, and the timestamp puts one
                ' between date and time.
                Dim HeaderMessege As String = Subject.Text + vbCr
                Dim BodyMessege As String = txtMessege.Text + vbCr
                sentAt = Today.Date + vbCr + TimeOfDay
                ' Runs before the upload, which sends message.msg from the application's base
                ' directory.
                msgMessage.SaveMessage(HeaderMessege, BodyMessege, sentAt)
                ' Each message gets a name of its own in the inbox, so none replaces another.
                My.Computer.Network.UploadFile(AppDomain.CurrentDomain.BaseDirectory + "message.msg", "ftp://files.example/inbox/Message" & Guid.NewGuid().ToString("N") & ".msg", "<FTP_USER>", "<FTP_PASSWORD>", True, 500)
            Catch ex As Exception
                ' Any save or upload error ends up here and is shown right-to-left; nothing is
                ' retried.
                MsgBox(ex.Message, MsgBoxStyle.MsgBoxRtlReading + MsgBoxStyle.MsgBoxRight, "Brariren")
            End Try
        Else
            MsgBox("برقراری ارتباط با سرور‌های وب‌سایت مژده، امکان پذیر نمی‌باشد. لطفا کانکشن اینترنت خود را بررسی کنید. در ایران وب سایت مژده فیلتر می‌باشد، لطفا از VPN استفاده کنید و یا از طریق وب‌سایت www.site.example فایل‌های مورد نظر خود را دانلود کنید.", MsgBoxStyle.MsgBoxRtlReading + MsgBoxStyle.MsgBoxRight, "نرم‌افزار مژده")
        End If
    End Sub


End Class
