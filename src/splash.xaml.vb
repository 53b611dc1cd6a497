Imports System.Security.Permissions
Imports System.Windows.Threading
Imports System.Threading
Imports System.Runtime.Remoting.Messaging
Imports WPF = System.Windows
Partial Public Class Splash

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ExitIfAlreadyRunning()
        txtBrarirenVersion.FlowDirection = System.Windows.FlowDirection.RightToLeft
        txtBrarirenVersion.Text = My.Application.Info.Version.ToString
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub ExitIfAlreadyRunning()
        If UBound(System.Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            MsgBox("نرم‌افزار نمونه در حال اجرا است", MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "نرم‌افزار نمونه")
            End
        Else

        End If
    End Sub

    Private Sub Splash_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Me.Close()
    End Sub
    ' Shows the main window from a background thread once the splash has loaded.
    Private Sub Splash_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        Dim thread As New Thread(AddressOf Me.showmainwindow)
        thread.SetApartmentState(ApartmentState.STA)
        thread.IsBackground = True
        thread.Start()
    End Sub

    Private Shared Sub Tick(ByVal data As Object)
        Console.WriteLine(data)
    End Sub

    Protected Delegate Sub RunDelegate()
    '=== The delegate method used to show the main window
    Public Sub showmainwindow()
        Dispatcher.Invoke(New RunDelegate(AddressOf activewindow))
    End Sub
    Public Sub activewindow()
        winmain.Activate()
        winmain.Show()
        Me.Close()
    End Sub
End Class
