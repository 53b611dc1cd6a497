' Stand-in for Telerik's WPF docking controls: plain WPF panels and tabs, no floating or auto-hide.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Namespace Telerik.Windows.Controls.Docking
    Public Enum DockPosition
        Right
    End Enum
End Namespace

Namespace Telerik.Windows.Controls
    Public Enum DockState
        DockedRight
    End Enum

    ''' <summary>Docking area: a DockPanel; docked split containers go to their side, the rest fills.</summary>
    Public Class RadDocking
        Inherits DockPanel
        ' Layout options of the real control; no floating windows or zombie hosts here.
        Public Property HasZombieDocumentHosts As Boolean
        Public Property HasFloatingToolWindows As Boolean
        Public Property HasDocumentPinnedHosts As Boolean
        Public Property ShowsPreviewFloatingDocumentWindow As Boolean

        Protected Overrides Sub OnInitialized(e As EventArgs)
            MyBase.OnInitialized(e)
            ' DockPanel lays out in order and the last child fills: docked containers go first.
            Dim docked = Children.OfType(Of UIElement)().Where(Function(c) c.ReadLocalValue(DockProperty) IsNot DependencyProperty.UnsetValue).ToList()
            For i = docked.Count - 1 To 0 Step -1
                Children.Remove(docked(i))
                Children.Insert(0, docked(i))
            Next
        End Sub
    End Class

    ''' <summary>Splits its children side by side in equal parts.</summary>
    Public Class RadSplitContainer
        Inherits UniformGrid
        Private _position As DockState

        Public Sub New()
            Rows = 1
        End Sub

        Public Property InitialPosition As DockState
            Get
                Return _position
            End Get
            Set(value As DockState)
                _position = value
                If value = DockState.DockedRight Then DockPanel.SetDock(Me, Dock.Right)
            End Set
        End Property
    End Class

    Public Class RadDocumentHost
        Inherits ContentControl
    End Class

    ''' <summary>A group of panes shown as tabs.</summary>
    Public Class RadPaneGroup
        Inherits TabControl
        Private _orientation As Orientation = Orientation.Horizontal

        ''' <summary>Vertical puts the tabs in a column at the side.</summary>
        Public Property TabOrientation As Orientation
            Get
                Return _orientation
            End Get
            Set(value As Orientation)
                _orientation = value
                TabStripPlacement = If(value = Orientation.Vertical, Dock.Left, Dock.Top)
            End Set
        End Property

        ''' <summary>Adds the pane as a tab of this group.</summary>
        Public Sub AddItem(pane As RadPane, position As Docking.DockPosition)
            Items.Add(pane)
        End Sub
    End Class

    ''' <summary>A pane: a tab with Header and Content.</summary>
    Public Class RadPane
        Inherits TabItem
        ' Panes here are always pinned and have no close button or pane menu.
        Public Property IsPinned As Boolean = True
        Public Property CanUserClose As Boolean = True
        Public Property ContextMenuTemplate As DataTemplate
    End Class
End Namespace
