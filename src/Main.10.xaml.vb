Imports System.Security.Permissions
Imports System.Data.OleDb
Imports Telerik.Windows.Controls
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Deployment.Application
Imports System.Threading.Thread


Partial Public Class Main
    Inherits System.Windows.Window
End Class
