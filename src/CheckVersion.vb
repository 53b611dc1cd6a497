' Records the running program's version in an XML file, and later compares a stored version
' against it to tell the user whether an update exists. SaveVersion writes the file through the
' private createNode helper. Both reader functions load the file back through a DataSet and show a
' right-to-left message. On a mismatch they also open the two web sites.
Imports System.Xml
Module CheckVersion


    Public Sub SaveVersion()
        Try
            ' The relative path resolves against the current working directory, not the program
            ' folder, unlike the BaseDirectory paths the other modules build.
            Dim writer As New XmlTextWriter("Version.xml", System.Text.Encoding.UTF8)
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.Indentation = 2
            writer.WriteStartElement("Brariren")
            ' Produces Brariren > Version > Edition, with the full four-part version string as the
            ' Edition text.
            createNode(My.Application.Info.Version.ToString, writer)
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Close()

        Catch ex As Exception
            ' On a write failure, asks the user to turn off the user account setting and opens
            ' that control panel page; the version shown is this program's own.
            MsgBox("لطفا از کنترل پنل سیستم خود وارد بخش یوزر شوید و تنظیمات مربوط به یوزر اکانت را غیر فعال کنید" & Chr(13) & _
                   "Current Version: " & My.Application.Info.Version.ToString, vbMsgBoxRight + vbMsgBoxRtlReading, "نرم‌افزار مژده")
            Process.Start("C:\Windows\System32\UserAccountControlSettings.exe")
        End Try


    End Sub

    Private Sub createNode(ByVal Edition As String, ByVal writer As XmlTextWriter)
        writer.WriteStartElement("Version")
        writer.WriteStartElement("Edition")
        writer.WriteString(Edition)
        writer.WriteEndElement()
        writer.WriteEndElement()
    End Sub

Public Function VersionReader() As String

    Dim reader1 As New Xml.XmlTextReader("version.xml")
    Dim dst As New DataSet
    dst.ReadXml(reader1)
    reader1.Close()
    ' There is no Try here, so a missing or malformed file raises to the caller. The value is the
    ' first column of the first row of the first table the DataSet infers from the file.
    Dim ver1 As String = dst.Tables(0).Rows(0).Item(0)
    If ver1 = My.Application.Info.Version.ToString Then
        MsgBox("شما از آخرین نسخه نرم‌افزار مژده استفاده می‌کنید" & Chr(13) & _
               "Current Version: " & ver1, vbMsgBoxRight + vbMsgBoxRtlReading, "نرم‌افزار مژده")
    Else
        MsgBox("نسخه جدید برای دانلود بر روی وب‌سایت مژده قرار داده شده است، می‌توانید دانلود کنید." & Chr(13) & Chr(13) & _
               "جدیدترین ویرایش نرم‌افزار:       " & ver1 & Chr(13), vbMsgBoxRight + vbInformation + vbMsgBoxRtlReading, "نرم‌افزار مژده - مخصوص کتاب مقدس")
        ' Both sites are opened, and each address is passed to explorer.exe as its argument.
        Dim SitePage As String = "http://www.brariren.net"
        Process.Start("explorer.exe", SitePage)
        SitePage = "http://www.brariren.org"
        Process.Start("explorer.exe", SitePage)
    End If
    ' The stored version is returned from both branches, so callers get it whether or not the
    ' versions match.
    Return ver1

End Function

    Public Function VersionReader2() As String


        Dim reader1 As New Xml.XmlTextReader("version.xml")
        Dim dst As New DataSet
        dst.ReadXml(reader1)
        reader1.Close()
        Dim ver1 As String = dst.Tables(0).Rows(0).Item(0)
        ' The version read once above serves the comparison and both messages.
        If ver1 = My.Application.Info.Version.ToString Then
            MsgBox("شما از آخرین نسخه نرم‌افزار مژده استفاده می‌کنید" & Chr(13) & _
                   "Current Version: " & ver1, vbMsgBoxRight + vbMsgBoxRtlReading, "نرم‌افزار مژده")
        Else
            ' Unlike VersionReader, this message also names the site and has no information icon.
            MsgBox("نسخه جدید برای دانلود بر روی وب‌سایت مژده قرار داده شده است، می‌توانید دانلود کنید" & Chr(13) & Chr(13) & _
                   "جدیدترین ویرایش نرم‌افزار:       " & ver1 & Chr(13) & Chr(13) & _
                   "www.brariren.org", vbMsgBoxRight + vbMsgBoxRtlReading, "نرم‌افزار مژده")
            Dim SitePage As String = "http://www.brariren.net"
            Process.Start("explorer.exe", SitePage)
            SitePage = "http://www.brariren.org"
            Process.Start("explorer.exe", SitePage)

        End If
        Return ver1
    End Function


End Module
