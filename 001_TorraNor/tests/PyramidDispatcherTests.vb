' The dispatcher's Pyramid supplier import (resource type 20): files fetched by FTP from the server's work folder
' (Debian's pyftpdlib as the server), read in the ANSI code page.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub PyramidSupplierFileIsDownloadedImportedAndMovedToProcOnTheServer()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Pyramid test'); select scope_identity()"))
        Dim root = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "pyramid-" & group)).FullName
        Directory.CreateDirectory(Path.Combine(root, "out", "proc"))
        Dim work = Directory.CreateDirectory(Path.Combine(root, "out", "work")).FullName
        Dim file = $"impsupplier_{group}.txt"
        ' The file is written in code page 1252 so that "ö" and "ä" reach the import as single
        ' ANSI bytes. Judging by the assert below, the first pipe-separated field becomes
        ' str_number and the second becomes str_name.
        IO.File.WriteAllText(Path.Combine(work, file), $"S{group}|Rörläggarna AB||08-1234|||12345-6|5678-9012" & vbCrLf, Text.Encoding.GetEncoding(1252))
        Dim ftp = StartFtpServer(root)
        Try
            ' The FTP server's host and port go in as the Uri's Authority. The file sits under
            ' out/work, and after a successful import it is expected in out/proc.
            Dim config = InsertConfigRow(company, group, 20, Nothing, New Uri(ftp.Url).Authority, "ftp", "secret", "", "in", "out")
            RunDispatcherUntilCompleted(group, config, 60)
        Finally
            ' Killing the server in Finally keeps a failed or timed-out dispatcher run from
            ' leaving the FTP process running.
            ftp.Server.Kill()
        End Try

        Assert.Equal("Rörläggarna AB", Execute("select str_name from imported_supplier where int_company = @p0 and str_number = @p1", company, "S" & group))
        Assert.True(IO.File.Exists(Path.Combine(root, "out", "proc", file)))
        Assert.True(IO.File.Exists(Path.Combine(MelroroCommon.DOWNLOAD_FOLDER, "pyramid", "processed", file)))
    End Sub

End Class
