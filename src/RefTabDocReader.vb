Imports System.Windows.Controls
Public Class RefTabDocReader
    Inherits FlowDocumentReader
    ''' <summary>
    ''' Shared, so one FlowDocumentReader serves the whole class, not one per instance.
    ''' </summary>
    Shared MainFlowDocReader As FlowDocumentReader = New FlowDocumentReader


End Class
