Imports System.IO

Public Partial Class AboutUs

#Region "Sub New Function"
    Public Sub New()

        InitializeComponent()

        txtBrarirenVersion.FlowDirection = System.Windows.FlowDirection.RightToLeft
        txtBrarirenVersion.Text = My.Application.Info.Version.ToString
    End Sub
#End Region

#Region "Sub For Form Load"
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try



            ' Both files are read beside the program, where Aboutus.rtf is downloaded, whatever
            ' the working directory.
            Dim License As String = AppDomain.CurrentDomain.BaseDirectory & "License agreement.rtf"

            ' A missing file raises nothing; the box stays empty.
            If File.Exists(License) Then
                Using fs As FileStream = New FileStream(License, FileMode.Open, FileAccess.Read)
                    Dim range As New System.Windows.Documents.TextRange(la.Document.ContentStart, la.Document.ContentEnd)
                    range.Load(fs, System.Windows.DataFormats.Rtf)
                End Using
            End If
            Dim Main As String = AppDomain.CurrentDomain.BaseDirectory & "Aboutus.rtf"

            If File.Exists(Main) Then
                Using fs As FileStream = New FileStream(Main, FileMode.Open, FileAccess.Read)
                    Dim range As New System.Windows.Documents.TextRange(au.Document.ContentStart, au.Document.ContentEnd)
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
