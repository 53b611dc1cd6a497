Imports System.Windows


''' <summary>
''' StartupUri in Application.xaml opens the splash screen; started with the argument lockfile,
''' the program opens the content lock tool instead.
''' </summary>
Class Application

    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        If e.Args.Contains("lockfile") Then StartupUri = New Uri("lockfile.xaml", UriKind.Relative)
    End Sub

    ''' <summary>
    ''' My.Application.Info: the version and titles of this program's assembly.
    ''' </summary>
    Friend ReadOnly Property Info() As ApplicationServices.AssemblyInfo
        Get
            Return New ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class
