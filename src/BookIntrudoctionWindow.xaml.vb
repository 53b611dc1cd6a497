' When the window loads, it reads the introduction rows for the current book number from a Jet
' database file, writes the Scripture field to brariren.html in the application folder and shows
' that page in IntroFrame. When the window closes, the HTML file is deleted so the temporary page
' does not outlive the window. EncryptFile.unlock is called on the data file before the connection
' opens and again after it closes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Media.Animation
Imports ADODB
Imports System.IO


''' <summary>
''' Interaction logic for BookIntrudoctionWindow.xaml
''' </summary>
Partial Public Class BookIntrudoctionWindow
    Inherits Window

    Private Sub BookIntrudoctionWindow_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        Dim pathString = AppDomain.CurrentDomain.BaseDirectory + "brariren.html"
        ' The existence check keeps closing from failing when no record was found and no page was
        ' written.
        If My.Computer.FileSystem.FileExists(pathString) Then
            My.Computer.FileSystem.DeleteFile(pathString)
        End If
    End Sub

    Private Sub BookIntrudoctionWindow_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles MyBase.Loaded
        GiveIntro()
    End Sub




    Private Sub GiveIntro()

        Dim cn As New ADODB.ConnectionClass
        Try

            Dim rs As New ADODB.RecordsetClass

            Dim SQLStr As String = String.Empty
            Dim CNstr As String = String.Empty

            Dim dataFile As String = AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Persian-BibleBookintroduction.dat"
            EncryptFile.unlock(dataFile)
            CNstr = "PROVIDER=Microsoft.Jet.OLEDB.4.0;DATA SOURCE=" + dataFile
            cn.Open(CNstr)
            SQLStr = " SELECT *   FROM  Bible where ( Book = ? )"
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = cn
            cmd.CommandText = SQLStr
            ' The book number is bound to the ? placeholder as an integer rather than joined into
            ' the SQL text; if CInt cannot convert it, the exception goes to the Catch.
            cmd.Parameters.Append(cmd.CreateParameter("Book", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, CInt(BibleChapterandVerseInfo.Booknumber)))
            ' A keyset cursor makes RecordCount return the real row count that bounds the loop; a
            ' forward-only cursor would report -1 and the loop would never run.
            rs.Open(cmd, Type.Missing, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


            Dim Text As String
            Dim i, verse As Integer

            ' Each record overwrites brariren.html and navigates again, so the page ends up showing
            ' the last matching record. With no match, no page is written and the frame stays
            ' empty.
            For verse = 1 To rs.RecordCount


                Text = rs.Fields("Scripture").Value

                i = FreeFile()
                Dim writeFile As String = AppDomain.CurrentDomain.BaseDirectory + "brariren.html"
                Using outputFile = File.Create(writeFile)
                    Using writer = New StreamWriter(outputFile)
                        writer.WriteLine(Text)
                    End Using
                End Using
                Dim txt As String = "brariren.html"
                Dim Path As String = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, txt)
                ' Navigate needs an absolute URI, so the file name is combined with the
                ' application folder.
                IntroFrame.Navigate(New Uri(Path))

                rs.MoveNext()


            Next
            rs.Close()
            cn.Close()
            EncryptFile.unlock(dataFile)


        Catch ex As Exception
            ' Errors are swallowed without any message; the file is closed and locked again.
            If cn.State = ADODB.ObjectStateEnum.adStateOpen Then cn.Close()
            ' The path is built again because dataFile declared inside Try is not in scope here.
            Dim dataFile As String = AppDomain.CurrentDomain.BaseDirectory + "brariren\data\Persian-BibleBookintroduction.dat"
            EncryptFile.unlock(dataFile)
        End Try

    End Sub

   
End Class
