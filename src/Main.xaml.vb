Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Deployment.Application
Partial Public Class Main
    Inherits System.Windows.Window


End Class
