Imports System.Net
Imports System.Net.Sockets

' The Symbrio project (165) and work order (166) exports through the dispatcher; Symbrio's FTP
' server is Debian's python3-pyftpdlib on a free loopback port.
Partial Public Class DispatcherTests

    ''' <summary>Runs the Symbrio export of the resource type for a new company with a closed project and a
    ''' work order under it; returns the kinds (name up to "_") of the files uploaded to Symbrio's Incoming folder.</summary>
    Private Shared Function SymbrioUploads(resourceType As Integer) As String()
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "Incoming"))
        Directory.CreateDirectory(MelroroCommon.TEMP_FOLDER.TrimEnd("\"c)) ' the program's folder has its temp folder
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim ftp = Process.Start(New ProcessStartInfo("/usr/bin/python3", $"-m pyftpdlib -i 127.0.0.1 -p {port} -d {root} -w -u sym -P pw") With {.UseShellExecute = False, .RedirectStandardError = True})
        Try
            ftp.BeginErrorReadLine()
            For n = 1 To 100 ' until it accepts connections
                Try
                    Using client As New TcpClient("127.0.0.1", port)
                        Exit For
                    End Using
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Dim group = New Random().Next(100000, 900000)
            Dim company = CInt(Execute("insert into company (str_name) values ('Symbrio test'); select scope_identity()"))
            Const columns = "(int_company, int_project0, int_project1, int_project2, int_status, int_manager, time_created, time_modified, time_end) values (@p0, @p1, 1, 0, 2, 7, getdate(), getdate(), '')"
            Execute("insert into project " & columns, company, group)
            Execute("insert into workorder " & columns, company, group)
            RunDispatcherUntilCompleted(group, InsertConfigRow(company, group, resourceType, Nothing, $"ftp://127.0.0.1:{port}", "sym", "pw", "CC", "DEST"), 60)
            Return Directory.GetFiles(Path.Combine(root, "Incoming")).Select(Function(f) Path.GetFileName(f).Split("_"c)(0)).OrderBy(Function(f) f).ToArray()
        Finally
            ftp.Kill()
            Directory.Delete(root, True)
        End Try
    End Function

    <Fact>
    Public Sub SymbrioProjectExportUploadsTheProjectAndItsWorkorderFiles()
        Assert.Equal({"AO", "HuvudProjekt", "Projekt"}, SymbrioUploads(165))
    End Sub

    <Fact>
    Public Sub SymbrioWorkorderExportUploadsTheMainProjectAndWorkorderFiles()
        Assert.Equal({"AO", "HuvudProjekt"}, SymbrioUploads(166))
    End Sub

End Class
