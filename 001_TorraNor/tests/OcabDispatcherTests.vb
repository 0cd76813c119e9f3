' The dispatcher's Ocab project export (resource type 10) and file export (11): XML files in the ANSI code page
' under an ISO-8859-1 declaration, sent by FTP (Debian's pyftpdlib as the server).
Partial Public Class DispatcherTests

    ''' <summary>Runs an Ocab row of a new group and company on the dispatcher and returns what the FTP server received.</summary>
    Private Shared Function RunOcab(company As Integer, group As Integer, resourceType As Integer, ParamArray parameters As String()) As String
        ' The FTP server's root folder, where the files it receives land.
        Dim root = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ocab-" & group)).FullName
        Dim ftp = StartFtpServer(root)
        Try
            ' The first three parameters are the server's host:port (the URL's Authority), user
            ' and password, followed by the caller's.
            Dim config = InsertConfigRow(company, group, resourceType, Nothing, {New Uri(ftp.Url).Authority, "ftp", "secret"}.Concat(parameters).ToArray())
            Execute("update external_sync_config set int_status = 2 where id = @p0", config)
            RunDispatcherUntilCompleted(group, config, 60)
        Finally
            ftp.Server.Kill()
        End Try
        Return root
    End Function

    Private Shared Function Latin1Xml(file As String) As String
        ' Decoded with code page 1252 although the declaration names ISO-8859-1. Å is the same
        ' single byte in both, so the content check holds.
        Dim xml = Text.Encoding.GetEncoding(1252).GetString(IO.File.ReadAllBytes(file))
        Assert.StartsWith("<?xml version=""1.0"" encoding=""ISO-8859-1""?>", xml)
        Return xml
    End Function

    <Fact>
    Public Sub OcabProjectExportSendsTheProjectsXmlAlsoWhenTheProgramFolderHasNoTemp()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Ocab test'); select scope_identity()"))
        Execute("insert into projectview (int_company, int_project0, int_project1, int_project2, int_status, str_project, str_invoice_name) values (@p0, 1, 2, 3, 1, @p1, 'Kund Åsa')", company, "P" & group)
        ' Deleting the program's temp folder makes the export run without it.
        If Directory.Exists(MelroroCommon.TEMP_FOLDER) Then Directory.Delete(MelroroCommon.TEMP_FOLDER, True)
        ' After the FTP parameters come "1", SYS (it shows up in the file names), an empty one,
        ' the path-to-column mappings one per line, and the element skeleton.
        Dim root = RunOcab(company, group, 10, "1", "SYS", "", "//order/AoNr=str_project" & vbCrLf & "//order/Kund=str_invoice_name",
                           "<e name=""order""><e name=""AoNr""/><e name=""Kund""/></e>")

        ' Exactly one file named dormelor_SYS_*.xml arrives.
        Dim xml = Latin1Xml(Assert.Single(Directory.GetFiles(root, "dormelor_SYS_*.xml")))
        Assert.Contains($"<AoNr>P{group}</AoNr>", xml)
        ' Å survives the trip through the ANSI encoding.
        Assert.Contains("<Kund>Kund Åsa</Kund>", xml)
    End Sub

    <Fact>
    Public Sub OcabProjectExportPutsProjectsPerFileProjectsInEachFile()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Ocab per file test'); select scope_identity()"))
        ' Two projects that differ only in int_project2 (3 and 4).
        Execute("insert into projectview (int_company, int_project0, int_project1, int_project2, int_status, str_project) values (@p0, 1, 2, 3, 1, @p1), (@p0, 1, 2, 4, 1, @p2)", company, "A" & group, "B" & group)
        Dim root = RunOcab(company, group, 10, "1", "SYS", "", "//order/AoNr=str_project", "<e name=""order""><e name=""AoNr""/></e>")

        Dim files = Directory.GetFiles(root, "dormelor_SYS_*.xml").Select(Function(f) Latin1Xml(f)).ToArray()
        Assert.Equal(2, files.Length)
        ' Two files, exactly one of which holds project A without project B.
        Assert.Single(files, Function(xml) xml.Contains($"<AoNr>A{group}</AoNr>") AndAlso Not xml.Contains($"<AoNr>B{group}</AoNr>"))
    End Sub

    <Fact>
    Public Sub OcabFullFileExportSendsEachProjectDocumentWithItsXml()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Ocab file test'); select scope_identity()"))
        Dim project = CStr(group) ' the folder names a project by number
        Execute("insert into projectview (int_company, int_status, str_project) values (@p0, 1, @p1)", company, project)
        ' The document is registered in the history under a backslash path relative to the file
        ' base.
        Execute("insert into filemanager_history (str_filepath, str_project, int_deleted) values (@p0, @p1, 0)", "project\" & project & "\ritning.pdf", project)
        ' The file base path is pointed at a temp folder and ends in a slash, since names are
        ' appended to it directly.
        MelroroCommon.filemanagerbasepath = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "files-" & group)).FullName & "/"
        ' A workorder folder is created beside project.
        Directory.CreateDirectory(MelroroCommon.filemanagerbasepath & "workorder")
        Dim folder = Directory.CreateDirectory(Path.Combine(MelroroCommon.filemanagerbasepath, "project", project)).FullName
        IO.File.WriteAllText(Path.Combine(folder, "ritning.pdf"), "%PDF-ritning")
        Dim root = RunOcab(company, group, 11, "", "SYS")

        ' The expected name repeats the export's pattern: SYS, the project, and the absolute hash
        ' code of the document's history path.
        Dim name = $"dormelor_dok_SYS_{project}_{Math.Abs(("project\" & project & "\ritning.pdf").GetHashCode())}"
        Assert.Equal("%PDF-ritning", IO.File.ReadAllText(Path.Combine(root, name & ".pdf")))
        ' The XML sent with the document shares its base name, followed by a suffix.
        Dim xml = Latin1Xml(Assert.Single(Directory.GetFiles(root, name & "_*.xml")))
        Assert.Contains($"<AoNr>{project}</AoNr>", xml)
        Assert.Contains("<Status>A</Status>", xml)
        ' Rubrik is the file name without its extension.
        Assert.Contains("<Rubrik>ritning</Rubrik>", xml)
    End Sub

End Class
