Imports System.Windows.Documents
Public Class RefDoc
    Inherits FlowDocument
    Shared MainFlowRefDoc As FlowDocument = New FlowDocument

    Private Sub RefDoc_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.GotFocus
        ' Sets the first block of Main.fdRef(0) right-to-left, not this document's, and needs at
        ' least one block there.
        Main.fdRef(0).Blocks.FirstBlock.FlowDirection = System.Windows.FlowDirection.RightToLeft
    End Sub
End Class
