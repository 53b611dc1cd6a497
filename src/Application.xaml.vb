Imports System.Windows


''' <summary>
''' StartupUri in Application.xaml opens the splash screen; this class adds nothing.
''' </summary>
Class Application

End Class
