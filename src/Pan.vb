''' <summary>
''' Extends the Telerik RadPane and keeps one shared RadPane instance for the class.
''' </summary>
Public Class Pan
    Inherits Telerik.Windows.Controls.RadPane
    Shared rPane As New Telerik.Windows.Controls.RadPane
End Class
