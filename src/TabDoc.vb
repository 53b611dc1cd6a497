' When the document loses focus, clipboard text over 1000 characters is cut to a prefix and given
' a footer block, and shorter text is written back unchanged.
Imports System.Windows
Imports System.Windows.Documents


Public Class TabDoc
    Inherits FlowDocument
    Private vnumber As Byte
    Shared MainFlowDoc As New FlowDocument()
    Private Sub TabDoc_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus
        ' Any exception from reading or writing the clipboard is ignored.
        Try
            Dim s As String = Clipboard.GetText()
            ' Text of exactly 1000 characters takes the Else branch and gets no footer.
            If s.Length > 1000 Then
                Clipboard.SetText(Leftstr(s, 1000) + Chr(13) + Chr(13) + "-----" + Chr(13) + "نرم‌افزار مژده" + Chr(13) + "http://www.software.example")
            Else
                Clipboard.SetText(s)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
