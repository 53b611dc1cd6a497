''' <summary>
''' Holds shared FTP connection settings, filled by fillremote, and one shared Main instance.
''' </summary>
Module Variable
    Public remoteHost, remoteUser, remotePass As String
    Public winmain As Main = New Main
    Sub fillremote()
        remoteHost = "files.example" : remoteUser = "<FTP_USER>" : remotePass = "<FTP_PASSWORD>"
    End Sub
End Module
