' Saves one status string to an XML file and reads it back. Saving nests the text as
' BottumTab/tabStatus/status; loading fills a DataSet and returns the first cell of its first
' table, or "False" on any error.
Imports System.Xml
Module SaveandLoad_BOTTOMTAB

    Public Sub SaveandLoadBOTTOMTAB(ByVal name As String, ByVal status As String)

        Try

            Dim writer As New XmlTextWriter(name, System.Text.Encoding.UTF8)
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.Indentation = 2

            writer.WriteStartElement("BottumTab")


            ' Called while the root element is still open, so tabStatus nests inside BottumTab.
            createNode(status, writer)


            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Close()

        Catch ex As Exception

        End Try

    End Sub
    Private Sub createNode(ByVal status As String, ByVal writer As XmlTextWriter)
        Try

            writer.WriteStartElement("tabStatus")

            writer.WriteStartElement("status")
            writer.WriteString(status)
            writer.WriteEndElement()

            writer.WriteEndElement()
        Catch ex As Exception

        End Try

    End Sub

    Public Function xmlReaderbottom(ByVal name As String) As String
        Try


            Dim DS As New DataSet
            ' Closed on a broken file too, or the file stays open and cannot be saved again.
            Using reader As New XmlTextReader(name)
                ' Stops the reader from resolving external resources the file refers to.
                reader.XmlResolver = Nothing
                DS.ReadXml(reader)
            End Using

            ' The DataSet infers tabStatus as a table whose first column is status, so this cell
            ' holds the saved text.
            Return DS.Tables(0).Rows(0).Item(0)
        Catch ex As Exception
            Return "False"
        End Try

    End Function

End Module
