Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.RadBook.Templates

Partial Public Class Main
    Inherits System.Windows.Window

    ''' <summary>
    ''' Parameterless delegate matching showhelpbottun, passed to Dispatcher.Invoke from the
    ''' download thread.
    ''' </summary>
    Public Delegate Sub DelegateVisibleHelp()
End Class
