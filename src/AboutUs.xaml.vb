' Shows the about window with the program's version and with licence and about text, each read as
' RTF into its own rich text box when the window loads. Either file may be missing, but any read
' error closes the window.
Imports System.IO

Public Partial Class AboutUs

#Region "Sub New Function"
    Public Sub New()

        InitializeComponent()

        ' The version box is set to right-to-left flow, which matches the right-to-left reading of
        ' the error message below.
        txtBrarirenVersion.FlowDirection = System.Windows.FlowDirection.RightToLeft
        txtBrarirenVersion.Text = My.Application.Info.Version.ToString
    End Sub
#End Region

#Region "Sub For Form Load"
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try



            ' Both files are read beside the program, where Aboutus.rtf is downloaded, whatever
            ' the working directory.
            Dim licensePath As String = AppDomain.CurrentDomain.BaseDirectory & "License agreement.rtf"

            If File.Exists(licensePath) Then
                Using fs As FileStream = New FileStream(licensePath, FileMode.Open, FileAccess.Read)
                    ' The range spans the whole document, so Load replaces what the box held
                    ' instead of inserting into it.
                    Dim range As New System.Windows.Documents.TextRange(LicenseText.Document.ContentStart, LicenseText.Document.ContentEnd)
                    range.Load(fs, System.Windows.DataFormats.Rtf)
                End Using
            End If
            Dim aboutUsPath As String = AppDomain.CurrentDomain.BaseDirectory & "Aboutus.rtf"

            ' If a file is missing, it is skipped without a message and its box is left unchanged.
            If File.Exists(aboutUsPath) Then
                Using fs As FileStream = New FileStream(aboutUsPath, FileMode.Open, FileAccess.Read)
                    Dim range As New System.Windows.Documents.TextRange(AboutUsText.Document.ContentStart, AboutUsText.Document.ContentEnd)
                    range.Load(fs, System.Windows.DataFormats.Rtf)
                End Using

            End If

        Catch ex As Exception
            ' Any failure in either file closes the window, even after the licence loaded; the
            ' user is told why.
            MsgBox(ex.Message, MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading, "Brariren")
            Close()
        End Try
    End Sub
#End Region

End Class
