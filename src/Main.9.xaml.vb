Imports System.Media
Imports System.Data.SqlClient
Imports System.Windows.Documents
Imports System.Windows.Threading
Imports System.Windows

Partial Public Class Main
    Inherits System.Windows.Window

End Class
