Imports System.Windows


''' <summary>
''' StartupUri in Application.xaml opens the splash screen; this class adds nothing.
''' </summary>
Class Application

    ''' <summary>
    ''' My.Application.Info: the version and titles of this program's assembly.
    ''' </summary>
    Friend ReadOnly Property Info() As ApplicationServices.AssemblyInfo
        Get
            Return New ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class
