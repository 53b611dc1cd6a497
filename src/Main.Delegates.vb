' Type-test helpers for flow-document blocks and inlines, plus parameterless Sub delegate types,
' shared with the rest of the partial Main window class.
#Region "Imports"
Imports System.Data.Common
Imports Microsoft.Win32
Imports System.IO.Packaging
Imports System.Data.SqlClient

Imports System.Security
Imports System.Security.Permissions

Imports System.Windows.Markup
Imports System.Windows.Xps.Packaging
Imports System.Windows.Threading


Imports Telerik.Windows.Controls.RibbonBar
Imports System.Windows.Media.Animation
Imports Telerik.Windows.Controls.RadBook.Templates
#End Region
Partial Public Class Main
    Inherits System.Windows.Window
#Region "Fields"
#End Region

    ''' <summary>
    ''' Returns True when the block is a Paragraph or a subclass of it; a Nothing argument yields
    ''' False rather than throwing.
    ''' </summary>
    Private Shared Function IsParagraph(check As System.Windows.Documents.Block) As Boolean
        Return TypeOf check Is System.Windows.Documents.Paragraph
    End Function

    ''' <summary>
    ''' Works like IsParagraph but for inlines: True only for a Run or a subclass, False for
    ''' Nothing.
    ''' </summary>
    Private Shared Function IsRun(check As System.Windows.Documents.Inline) As Boolean
        Return TypeOf check Is System.Windows.Documents.Run
    End Function

    Private Delegate Sub SomeMethodDelegate()
#Region "Ribbon tab"
    ''' <summary>
    ''' Each of these delegates takes no arguments and returns nothing, so any parameterless Sub can
    ''' be wrapped by them.
    ''' </summary>
    Protected Delegate Sub DelegateSearch()
    Protected Delegate Sub Nextdelegate()
    Protected Delegate Sub BackupDel()
    Protected Delegate Sub RestoreDel()
#End Region

    Public Delegate Sub DelegateVisibleHelp()

End Class
