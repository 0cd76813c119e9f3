Imports System.Net
Imports System.Net.Sockets

' The dispatcher's FTP import (173) and export (174) against a local FTP server (Debian's python3-pyftpdlib).
Partial Public Class DispatcherTests

    ''' <summary>Starts pyftpdlib on a free loopback port serving root for user "ftp", password "secret";
    ''' returns the process and its URL once it accepts connections.</summary>
    Private Shared Function StartFtpServer(root As String) As (Server As Process, Url As String)
        ' Port 0 lets the system choose a free loopback port. The listener is stopped before
        ' pyftpdlib is started on that same port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' -w grants write access, which uploads and moves on the server need. -u and -P set the
        ' single account. Standard error is redirected and read asynchronously, so the server's
        ' log output is drained.
        Dim server = Process.Start(New ProcessStartInfo("/usr/bin/python3", $"-m pyftpdlib -i 127.0.0.1 -p {port} -d {root} -w -u ftp -P secret") With {.UseShellExecute = False, .RedirectStandardError = True})
        server.BeginErrorReadLine()
        ' Polls up to 100 times, 100 ms apart (about 10 seconds), until a TCP connect succeeds.
        ' After the last try it returns anyway.
        For n = 1 To 100
            Try
                Using client As New TcpClient("127.0.0.1", port)
                    ' Exit For inside Using still disposes the client before leaving the loop.
                    Exit For
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return (server, $"ftp://127.0.0.1:{port}")
    End Function

    Private Shared Function NewFolder(ParamArray subFolders As String()) As String
        ' A fresh folder under the temp path, named by a GUID without dashes. An empty subfolder
        ' name just creates the root itself, as NewFolder("") does.
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        For Each subFolder In subFolders
            Directory.CreateDirectory(Path.Combine(root, subFolder))
        Next
        Return root
    End Function

    <Fact>
    Public Sub FtpImportDownloadsMatchingFilesAndMovesThemOnTheServer()
        Dim remote = NewFolder("in", "done")
        Dim local = NewFolder("")
        File.WriteAllText(Path.Combine(remote, "in", "a.csv"), "1;2")
        File.WriteAllText(Path.Combine(remote, "in", "b.txt"), "skip")
        Dim ftp = StartFtpServer(remote)
        Try
            Dim group = New Random().Next(100000, 900000)
            ' Company 0 and job 173, with these parameters: the remote folder "in", the local
            ' folder, the URL, user and password, then the mask *.csv. Further on come "1" and
            ' "done", the server folder the asserts below find the file moved to.
            Dim config = InsertConfigRow(0, group, 173, Nothing, "in", local, ftp.Url, "ftp", "secret", "*.csv", "", "", "1", "done")
            RunDispatcherUntilCompleted(group, config, 60)
        Finally
            ' Killed in Finally, so a failing run leaves no server holding the port.
            ftp.Server.Kill()
        End Try
        Assert.Equal("1;2", File.ReadAllText(Path.Combine(local, "a.csv")))
        Assert.False(File.Exists(Path.Combine(local, "b.txt")))
        ' Only b.txt is left in "in", so the matching file has left the server folder.
        Assert.Equal({"b.txt"}, Directory.GetFiles(Path.Combine(remote, "in")).Select(AddressOf Path.GetFileName))
        Assert.Equal("1;2", File.ReadAllText(Path.Combine(remote, "done", "a.csv")))
    End Sub

    <Fact>
    Public Sub FtpExportUploadsMatchingFilesAndDeletesThemLocally()
        Dim remote = NewFolder("out")
        Dim local = NewFolder("")
        File.WriteAllText(Path.Combine(local, "a.csv"), "1;2")
        File.WriteAllText(Path.Combine(local, "b.txt"), "skip")
        Dim ftp = StartFtpServer(remote)
        Try
            Dim group = New Random().Next(100000, 900000)
            ' For job 174 the local folder comes first and the remote one second, the opposite
            ' order to the import.
            Dim config = InsertConfigRow(0, group, 174, Nothing, local, "out", ftp.Url, "ftp", "secret", "*.csv")
            RunDispatcherUntilCompleted(group, config, 60)
        Finally
            ftp.Server.Kill()
        End Try
        Assert.Equal("1;2", File.ReadAllText(Path.Combine(remote, "out", "a.csv")))
        ' a.csv is gone locally after its upload, while b.txt stays because it does not match the
        ' mask.
        Assert.Equal({"b.txt"}, Directory.GetFiles(local).Select(AddressOf Path.GetFileName))
    End Sub

End Class
