' Stand-in for Telerik's WPF busy indicator, tool tips, alert window and routed event arguments.
Imports System.Windows
Imports System.Windows.Controls

Namespace Telerik.Windows
    Public Class RadRoutedEventArgs
        Inherits RoutedEventArgs

        Public Sub New(routedEvent As RoutedEvent, source As Object)
            MyBase.New(routedEvent, source)
        End Sub
    End Class

    Public Delegate Sub RadRoutedEventHandler(sender As Object, e As RadRoutedEventArgs)
End Namespace

Namespace Telerik.Windows.Controls
    ''' <summary>Shows its content, or BusyContent in its place while IsBusy.</summary>
    Public Class RadBusyIndicator
        Inherits ContentControl
        Private _busy As Boolean
        Private _content As Object

        Public Property BusyContent As Object

        Public Property IsBusy As Boolean
            Get
                Return _busy
            End Get
            Set(value As Boolean)
                If value = _busy Then Return
                _busy = value
                ' While busy this stub swaps Content for BusyContent and restores it afterwards;
                ' Telerik's indicator instead shows its busy content over the content, which stays
                ' in place beneath.
                If value Then
                    _content = Content
                    Content = BusyContent
                Else
                    Content = _content
                End If
            End Set
        End Property
    End Class

    Public Class RadToolTip
        Inherits ToolTip
    End Class

    ''' <summary>RadToolTipService.ToolTip is WPF's ToolTipService.ToolTip.</summary>
    Public NotInheritable Class RadToolTipService
        Public Shared ReadOnly ToolTipProperty As DependencyProperty = ToolTipService.ToolTipProperty.AddOwner(GetType(RadToolTipService))

        Public Shared Function GetToolTip(o As DependencyObject) As Object
            Return o.GetValue(ToolTipProperty)
        End Function
        Public Shared Sub SetToolTip(o As DependencyObject, value As Object)
            o.SetValue(ToolTipProperty, value)
        End Sub
    End Class

    Public NotInheritable Class RadWindow
        ''' <summary>Shows a message box with the content.</summary>
        Public Shared Sub Alert(content As Object)
            MessageBox.Show(content.ToString())
        End Sub
    End Class
End Namespace
