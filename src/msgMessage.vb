Imports System.Xml

Module msgMessage

    Public msgSubject1, msgContent1, msgDate1 As String


    Public Sub SaveMessage(ByVal subject As String, ByVal content As String, ByVal [date] As String)
        Try
            ' Overwrites any existing file with a root that holds a single Message element.
            Dim writer As New XmlTextWriter(AppDomain.CurrentDomain.BaseDirectory & "Message.msg", System.Text.Encoding.UTF8)
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.Indentation = 2
            writer.WriteStartElement("Message")
            createNode(subject, content, [date], writer)
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Close()

        Catch ex As Exception
            ' The caller must not go on to send a message that was not saved.
            Throw
        End Try


    End Sub

    Private Sub createNode(ByVal pSubject As String, ByVal pContent As String, ByVal pDate As String, ByVal writer As XmlTextWriter)
        writer.WriteStartElement("Message")
        writer.WriteStartElement("Subject")
        writer.WriteString(pSubject)
        writer.WriteEndElement()
        writer.WriteStartElement("Content")
        writer.WriteString(pContent)
        writer.WriteEndElement()
        writer.WriteStartElement("msgDate")
        writer.WriteString(pDate)
        writer.WriteEndElement()
        writer.WriteEndElement()
    End Sub

    Public Sub MessageReader()
        Dim str As String
        Dim reader1 As New Xml.XmlTextReader(AppDomain.CurrentDomain.BaseDirectory & "Message.msg")
        Dim dst As New DataSet
        dst.ReadXml(reader1)
        reader1.Close()
        ' Columns are read by position, so the Subject, Content, msgDate order written by
        ' createNode must stay. Only the first row, the newest message, is shown.
        msgSubject1 = dst.Tables(0).Rows(0).Item(0)
        msgContent1 = dst.Tables(0).Rows(0).Item(1)
        msgDate1 = dst.Tables(0).Rows(0).Item(2)


        str = msgSubject1 + Chr(13) + Chr(10) + msgContent1 + Chr(13) + Chr(10) + msgDate1 + Chr(13) + Chr(10)
        MsgBox(str, vbMsgBoxRight + vbMsgBoxRtlReading + vbInformation, "جدیدترین پیغام از طرف تیم‌ نرم‌افرازی مژده")
    End Sub

    Public Sub AddNewMessage(ByVal subject As String, ByVal content As String, ByVal [date] As String)
        Dim contentElement As XmlElement
        Dim dateElement As XmlElement
        ' The first message creates the file. Later messages are put first under the existing
        ' root, so older ones are kept after them.
        If Not My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory & "Message.msg") Then
            SaveMessage(subject, content, [date])
        Else

            Dim doc As New XmlDocument
            Dim subjectElement As XmlElement
            doc.Load(AppDomain.CurrentDomain.BaseDirectory & "Message.msg")
            Dim messageElement As XmlElement = doc.CreateElement("Message")
            subjectElement = doc.CreateElement("Subject")
            subjectElement.InnerText = subject
            contentElement = doc.CreateElement("Content")
            contentElement.InnerText = content
            dateElement = doc.CreateElement("msgDate")
            dateElement.InnerText = [date]

            messageElement.AppendChild(subjectElement)
            messageElement.AppendChild(contentElement)
            messageElement.AppendChild(dateElement)


            ' Put first, so the newest message is the one MessageReader shows.
            doc.DocumentElement.PrependChild(messageElement)

            doc.Save(AppDomain.CurrentDomain.BaseDirectory & "Message.msg")
        End If
    End Sub


    Public Sub msgReader()

    End Sub

End Module
