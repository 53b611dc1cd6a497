Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Partial Public Class Main
    Inherits System.Windows.Window

End Class
