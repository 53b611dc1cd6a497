Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Brariren.FTPLib
Imports Xunit

''' <summary>
''' A real FTP server (Debian's python3-pyftpdlib) on 127.0.0.1 and a free port, serving a temp
''' folder with one account; stopped and removed after the tests of the class.
''' </summary>
Public Class FtpServer
    Implements IDisposable
    ''' <summary>
    ''' One account and a fresh temp root per fixture, so a test never sees files left by another
    ''' run.
    ''' </summary>
    Public Const User As String = "reader", Pass As String = "secret"
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "ftp" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer
    Private ReadOnly server As Process

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Root, "bible", "files"))
        ' Port 0 makes the system pick a free port; the listener is stopped at once so pyftpdlib
        ' can bind that number.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' Debian's own python3 holds the package, even when another python3 comes first in PATH.
        Dim python As String = If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3")
        server = Process.Start(New ProcessStartInfo(python, String.Format("-m pyftpdlib -i 127.0.0.1 -p {0} -d ""{1}"" -u {2} -P {3}", Port, Root, User, Pass)) With {
            .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        server.BeginErrorReadLine() ' its log is read and dropped, so a full pipe can't stall it
        server.BeginOutputReadLine()
        ' Polls up to 100 times, 100 ms apart, so about ten seconds; a dead process fails at once,
        ' and the first accepted TCP connection ends the wait.
        For i As Integer = 1 To 100
            If server.HasExited Then Throw New InvalidOperationException("pyftpdlib did not start")
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                End Using
                Return
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException("pyftpdlib is not listening")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Killed, then waited for, so the server no longer serves Root when the folder and its
        ' contents are deleted.
        server.Kill()
        server.WaitForExit()
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' xUnit builds one FtpServer for all tests of the class but a new FtpTests per test, so each test
''' gets its own download folder and a freshly written big.bem.
''' </summary>
Public Class FtpTests
    Implements IClassFixture(Of FtpServer), IDisposable
    Private ReadOnly srv As FtpServer
    ''' <summary>
    ''' Ends with the separator because the tests join file names to it by plain concatenation.
    ''' </summary>
    Private ReadOnly local As String = Path.Combine(Path.GetTempPath(), "dl" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly content(99999) As Byte

    Public Sub New(ByVal srv As FtpServer)
        Me.srv = srv
        Directory.CreateDirectory(local)
        ' Seed 7 gives the same 100000 bytes in every run; content(99999) holds 100000 elements.
        Call New Random(7).NextBytes(content)
        File.WriteAllBytes(Path.Combine(srv.Root, "bible", "files", "big.bem"), content)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(local, True)
    End Sub

    Private Function Open() As FTP
        Dim f As New FTP()
        f.Connect("127.0.0.1", FtpServer.User, FtpServer.Pass, srv.Port)
        f.ChangeDir("bible/files")
        Return f
    End Function

    ' Runs the callers' loop; returns the number of steps and the bytes they brought.
    Private Function Fetch(ByVal f As FTP, ByRef bytes As Long) As Integer
        ' Counts only calls that returned bytes; a return of 0 or less ends the loop.
        Dim steps As Integer, n As Integer
        Do
            n = f.DoDownload()
            bytes += n
            If n > 0 Then steps += 1
        Loop While n > 0
        Return steps
    End Function

    <Fact>
    Public Sub DownloadsAFileBlockByBlock()
        Dim f As FTP = Open()
        f.OpenDownload(local, "big.bem", True)
        Dim bytes As Long
        ' More than one step shows the 100000 bytes arrive in several blocks rather than in one
        ' call.
        Assert.True(Fetch(f, bytes) > 1)
        Assert.Equal(100000L, f.FileSize)
        Assert.Equal(f.FileSize, f.BytesTotal)
        Assert.Equal(content, File.ReadAllBytes(local & "big.bem"))
    End Sub

    <Fact>
    Public Sub ResumesAPartialFile()
        File.WriteAllBytes(local & "big.bem", content.Take(30001).ToArray())
        Dim f As FTP = Open()
        f.OpenDownload(local, "big.bem", True)
        Dim bytes As Long
        Fetch(f, bytes)
        ' The 30001 bytes already on disk plus the 69999 fetched make 100000, and BytesTotal
        ' counts the whole file, not just what this session moved.
        Assert.Equal(100000L - 30001L, bytes) ' only the missing part travelled
        Assert.Equal(f.FileSize, f.BytesTotal)
        Assert.Equal(content, File.ReadAllBytes(local & "big.bem"))
    End Sub

    <Fact>
    Public Sub WrongPasswordOrMissingFileThrows()
        ' ThrowsAny accepts any exception type, so the test does not fix which one Connect or
        ' OpenDownload raises.
        Assert.ThrowsAny(Of Exception)(Sub() Call New FTP().Connect("127.0.0.1", FtpServer.User, "wrong", srv.Port))
        Dim f As FTP = Open()
        Assert.ThrowsAny(Of Exception)(Sub() f.OpenDownload(local, "none.bem", True))
    End Sub
End Class
