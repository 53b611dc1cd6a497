' Stand-in for Telerik's WPF tree view: a WPF TreeView with settable selection and item paths.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Namespace Telerik.Windows.Controls
    ''' <summary>A tree whose items are RadTreeViewItems; one item is selected at a time.</summary>
    Public Class RadTreeView
        Inherits TreeView
        Public Event SelectionChanged As SelectionChangedEventHandler
        ' Lines between items: WPF's tree draws none.
        Public Property IsLineEnabled As Boolean
        Public Property SelectionMode As SelectionMode = SelectionMode.Single
        Public Property PathSeparator As String = "\"

        Public Shadows Property SelectedItem As Object
            Get
                Return MyBase.SelectedItem
            End Get
            Set(value As Object)
                If value Is Nothing Then
                    If SelectedContainer IsNot Nothing Then SelectedContainer.IsSelected = False
                Else
                    DirectCast(value, TreeViewItem).IsSelected = True
                End If
            End Set
        End Property

        Public ReadOnly Property SelectedItems As IList
            Get
                Return If(SelectedItem Is Nothing, New List(Of Object), New List(Of Object) From {SelectedItem})
            End Get
        End Property

        ''' <summary>The selected item's container (the items here are their own containers).</summary>
        Public ReadOnly Property SelectedContainer As RadTreeViewItem
            Get
                Return TryCast(SelectedItem, RadTreeViewItem)
            End Get
        End Property

        Protected Overrides Sub OnSelectedItemChanged(e As RoutedPropertyChangedEventArgs(Of Object))
            MyBase.OnSelectedItemChanged(e)
            Dim removed As New List(Of Object), added As New List(Of Object)
            If e.OldValue IsNot Nothing Then removed.Add(e.OldValue)
            If e.NewValue IsNot Nothing Then added.Add(e.NewValue)
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs(Selector.SelectionChangedEvent, removed, added))
        End Sub

        ''' <summary>The item reached by following the headers in path, split by separator.</summary>
        Public Function GetItemByPath(path As String, Optional separator As String = Nothing) As RadTreeViewItem
            Return Walk(path, separator, False)
        End Function

        ''' <summary>Expands every item along path.</summary>
        Public Sub ExpandItemByPath(path As String, Optional separator As String = Nothing)
            Walk(path, separator, True)
        End Sub

        Private Function Walk(path As String, separator As String, expand As Boolean) As RadTreeViewItem
            Dim item As RadTreeViewItem = Nothing
            Dim level As ItemCollection = Items
            For Each header In path.Split({If(separator, PathSeparator)}, StringSplitOptions.None)
                item = level.OfType(Of RadTreeViewItem)().FirstOrDefault(Function(i) i.ToString() = header)
                If item Is Nothing Then Return Nothing
                If expand Then item.IsExpanded = True
                level = item.Items
            Next
            Return item
        End Function
    End Class

    Public Class RadTreeViewItem
        Inherits TreeViewItem

        Public ReadOnly Property ParentItem As RadTreeViewItem
            Get
                Return TryCast(ItemsControlFromItemContainer(Me), RadTreeViewItem)
            End Get
        End Property

        ''' <summary>Position among its siblings, -1 when not in a tree.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Dim owner = ItemsControlFromItemContainer(Me)
                Return If(owner Is Nothing, -1, owner.Items.IndexOf(Me))
            End Get
        End Property

        ''' <summary>The header's text.</summary>
        Public Overrides Function ToString() As String
            Return If(Header Is Nothing, "", Header.ToString())
        End Function
    End Class
End Namespace
