' Stand-in for Telerik's WPF ribbon controls: plain WPF tabs, group boxes, buttons and lists.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace Telerik.Windows.Controls
    Public Enum ButtonSize
        Small
        Medium
        Large
    End Enum

    ''' <summary>Ribbon: tabs of groups, with a help button that raises HelpRequested.</summary>
    <ContentProperty("Items")>
    Public Class RadRibbonBar
        Inherits ContentControl
        Public Shared ReadOnly HelpRequestedEvent As RoutedEvent =
            EventManager.RegisterRoutedEvent("HelpRequested", RoutingStrategy.Bubble, GetType(RadRoutedEventHandler), GetType(RadRibbonBar))
        Private ReadOnly _tabs As New TabControl
        Private ReadOnly _help As New Button With {.Content = "?", .VerticalAlignment = VerticalAlignment.Top}

        Public Sub New()
            DockPanel.SetDock(_help, Dock.Right)
            AddHandler _help.Click, Sub() RaiseEvent HelpRequested(Me, New RadRoutedEventArgs(HelpRequestedEvent, Me))
            Dim panel As New DockPanel
            panel.Children.Add(_help)
            panel.Children.Add(_tabs)
            Content = panel
        End Sub

        Public ReadOnly Property Items As ItemCollection
            Get
                Return _tabs.Items
            End Get
        End Property

        Public Property ApplicationMenu As New ApplicationMenu

        Public Property HelpButtonVisibility As Visibility
            Get
                Return _help.Visibility
            End Get
            Set(value As Visibility)
                _help.Visibility = value
            End Set
        End Property

        Public Custom Event HelpRequested As RadRoutedEventHandler
            AddHandler(value As RadRoutedEventHandler)
                Me.AddHandler(HelpRequestedEvent, value)
            End AddHandler
            RemoveHandler(value As RadRoutedEventHandler)
                Me.RemoveHandler(HelpRequestedEvent, value)
            End RemoveHandler
            RaiseEvent(sender As Object, e As RadRoutedEventArgs)
                Me.RaiseEvent(e)
            End RaiseEvent
        End Event
    End Class

    Public Class ApplicationMenu
        Inherits ContextMenu

        ''' <summary>Closes the open submenus.</summary>
        Public Sub HideInternalPopups()
            For Each item In Items.OfType(Of MenuItem)()
                item.IsSubmenuOpen = False
            Next
        End Sub
    End Class

    ''' <summary>A ribbon tab: its groups side by side, below a header of its natural size.</summary>
    <ContentProperty("Items")>
    Public Class RadRibbonTab
        Inherits TabItem
        Private ReadOnly _panel As New StackPanel With {.Orientation = Orientation.Horizontal}

        ' A TabItem is the header: a Height or Width set on the tab would size the header and
        ' leave the groups below it no room, so both stay Auto.
        Shared Sub New()
            HeightProperty.OverrideMetadata(GetType(RadRibbonTab), New FrameworkPropertyMetadata(Double.NaN, Nothing, Function(d, v) Double.NaN))
            WidthProperty.OverrideMetadata(GetType(RadRibbonTab), New FrameworkPropertyMetadata(Double.NaN, Nothing, Function(d, v) Double.NaN))
        End Sub

        Public Sub New()
            Content = _panel
        End Sub

        Public ReadOnly Property Items As UIElementCollection
            Get
                Return _panel.Children
            End Get
        End Property
    End Class

    ''' <summary>A ribbon group: a titled box whose items run down in columns.</summary>
    <ContentProperty("Items")>
    Public Class RadRibbonGroup
        Inherits GroupBox
        Private ReadOnly _panel As New WrapPanel With {.Orientation = Orientation.Vertical}

        Public Sub New()
            Content = _panel
        End Sub

        Public ReadOnly Property Items As UIElementCollection
            Get
                Return _panel.Children
            End Get
        End Property
    End Class

    Public Class RadButton
        Inherits Button
    End Class

    ''' <summary>A button showing Text (when no other Content is given) and LargeImage.</summary>
    Public Class RadRibbonButton
        Inherits Button
        Private _text As String
        Private _size As ButtonSize = ButtonSize.Large
        Private _image As ImageSource

        ' Layout hint of the real ribbon; nothing to do here.
        Public Property RibbonTabWrapMode As String

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If Content Is Nothing OrElse Equals(Content, _text) Then Content = value
                _text = value
            End Set
        End Property

        Public Property ScreenTip As Object
            Get
                Return ToolTip
            End Get
            Set(value As Object)
                ToolTip = value
            End Set
        End Property

        Public Property Size As ButtonSize
            Get
                Return _size
            End Get
            Set(value As ButtonSize)
                _size = value
                ShowImage()
            End Set
        End Property

        Public Property LargeImage As ImageSource
            Get
                Return _image
            End Get
            Set(value As ImageSource)
                _image = value
                ShowImage()
            End Set
        End Property

        ' Large: image above the content; Small and Medium: a small image before it.
        Private Sub ShowImage()
            If _image Is Nothing Then Return
            Dim large = _size = ButtonSize.Large
            Dim panel As New FrameworkElementFactory(GetType(StackPanel))
            panel.SetValue(StackPanel.OrientationProperty, If(large, Orientation.Vertical, Orientation.Horizontal))
            Dim picture As New FrameworkElementFactory(GetType(Image))
            picture.SetValue(Image.SourceProperty, _image)
            picture.SetValue(HeightProperty, If(large, 32.0, 16.0))
            panel.AppendChild(picture)
            Dim presenter As New FrameworkElementFactory(GetType(ContentPresenter))
            presenter.SetBinding(ContentPresenter.ContentProperty, New Binding())
            panel.AppendChild(presenter)
            ContentTemplate = New DataTemplate With {.VisualTree = panel}
        End Sub
    End Class

    ''' <summary>An editable combo box.</summary>
    Public Class RadRibbonComboBox
        Inherits ComboBox

        Public Sub New()
            IsEditable = True
        End Sub
    End Class

    Public Class RadRibbonGallery
        Inherits ListBox
    End Class

    Public Class RadGalleryItem
        Inherits ListBoxItem
    End Class
End Namespace
