Imports System.IO
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Namespace FTPLib
    ''' <summary>
    ''' A plain FTP client for the update centres: log in, change folder, then fetch one file in
    ''' passive binary mode, one block per DoDownload call. Every failed reply throws an
    ''' IOException carrying the server's reply line; any failure first closes the connections
    ''' and the local file.
    ''' </summary>
    Public Class FTP
        Private host As String
        Private control As TcpClient
        Private reader As StreamReader
        Private writer As StreamWriter
        Private data As TcpClient
        Private dataStream As NetworkStream
        Private target As FileStream
        Private ReadOnly buffer(8191) As Byte

        ' Bytes of the remote file, and bytes of it that are on disk now (a resumed part counts).
        Public Property FileSize As Long
        Public Property BytesTotal As Long

        Public Sub Connect(ByVal host As String, ByVal user As String, ByVal pass As String, Optional ByVal port As Integer = 21)
            Me.host = host
            control = New TcpClient(host, port)
            control.ReceiveTimeout = 30000
            Dim s As NetworkStream = control.GetStream()
            reader = New StreamReader(s)
            writer = New StreamWriter(s) With {.AutoFlush = True, .NewLine = vbCrLf}
            Send(Nothing, 220)
            ' 230 right after USER means no password is asked for.
            If Send("USER " & user, 230, 331).StartsWith("331") Then Send("PASS " & pass, 230)
            Send("TYPE I", 200)
        End Sub

        Public Sub ChangeDir(ByVal path As String)
            Send("CWD " & path, 250, 200)
        End Sub

        ''' <summary>
        ''' Starts fetching remoteFile into localFolder (a folder ending in "\", or Nothing for the
        ''' working folder). With resume, a partial local file is continued from its length.
        ''' </summary>
        Public Sub OpenDownload(ByVal localFolder As String, ByVal remoteFile As String, ByVal [resume] As Boolean)
            Dim localFile As String = If(localFolder Is Nothing, remoteFile, localFolder & remoteFile)
            FileSize = CLng(Send("SIZE " & remoteFile, 213).Substring(4).Trim())
            BytesTotal = 0
            If [resume] AndAlso File.Exists(localFile) Then BytesTotal = New FileInfo(localFile).Length
            If BytesTotal > 0 AndAlso BytesTotal >= FileSize Then
                Quit() ' already complete: DoDownload returns 0 at once
                Return
            End If
            ' "227 Entering Passive Mode (h1,h2,h3,h4,p1,p2)": the data port is p1*256+p2 on the
            ' same host as the control connection.
            Dim m As Match = Regex.Match(Send("PASV", 227), "(\d+),(\d+),(\d+),(\d+),(\d+),(\d+)")
            data = New TcpClient(host, CInt(m.Groups(5).Value) * 256 + CInt(m.Groups(6).Value))
            data.ReceiveTimeout = 30000
            If BytesTotal > 0 Then Send("REST " & BytesTotal, 350)
            Send("RETR " & remoteFile, 150, 125)
            dataStream = data.GetStream()
            target = New FileStream(localFile, If(BytesTotal > 0, FileMode.Append, FileMode.Create), FileAccess.Write)
        End Sub

        ''' <summary>
        ''' Saves the next block and returns its length; returns 0 once the whole file is saved,
        ''' closed and the server has confirmed the transfer.
        ''' </summary>
        Public Function DoDownload() As Integer
            If dataStream Is Nothing Then Return 0
            Dim n As Integer
            Try
                n = dataStream.Read(buffer, 0, buffer.Length)
                If n > 0 Then target.Write(buffer, 0, n)
            Catch
                Release()
                Throw
            End Try
            If n > 0 Then
                BytesTotal += n
                Return n
            End If
            target.Close()
            data.Close()
            dataStream = Nothing
            Send(Nothing, 226, 250)
            Quit()
            Return 0
        End Function

        Private Sub Quit()
            writer.WriteLine("QUIT")
            control.Close()
        End Sub

        ' After a failure: lets go of the local file and both connections, so the caller can
        ' remove a partial file and no socket stays open.
        Private Sub Release()
            If target IsNot Nothing Then target.Close()
            If data IsNot Nothing Then data.Close()
            dataStream = Nothing
            control.Close()
        End Sub

        ' Sends a command (Nothing only reads) and returns the reply line; a reply code that is
        ' not one of ok throws.
        Private Function Send(ByVal command As String, ByVal ParamArray ok() As Integer) As String
            Try
                If command IsNot Nothing Then writer.WriteLine(command)
                Dim line As String = reader.ReadLine()
                ' A reply of several lines starts "123-" and ends with a line starting "123 ".
                If line IsNot Nothing AndAlso line.Length > 3 AndAlso line(3) = "-"c Then
                    Dim last As String = line.Substring(0, 3) & " "
                    Do
                        line = reader.ReadLine()
                    Loop Until line Is Nothing OrElse line.StartsWith(last)
                End If
                If line Is Nothing Then Throw New IOException("FTP: the server closed the connection")
                If Array.IndexOf(ok, CInt(line.Substring(0, 3))) < 0 Then Throw New IOException("FTP: " & line)
                Return line
            Catch
                Release()
                Throw
            End Try
        End Function
    End Class
End Namespace
