' Exports project data and project or work-order documents from the database and the file manager
' folder to an FTP server as XML files. syncHandlerOcabskador reads its settings from the current
' rs1 row and branches on rs1("int_resourcetype"). Type 10 streams matching projects through
' ocabskadorXMLTree, which fills a configurable template using ocabskadorfieldvalue and nested
' queries. Type 11 sends documents through ocabskadorexportfile, either from filemanager_history
' rows or by walking folders with ocabskadortraversefiles. Each output file is written in
' TEMP_FOLDER and then moved into UPLOAD_FOLDER\ocabskador-<id>\, from which FTPOcabskadorUpload
' sends everything, and progress is saved back to external_sync_config.
Imports System.Data.SqlClient
Module MelroroOcabskador
    ''' <summary>
    ''' Writes one XML descriptor into the sync folder for a document and, for a live file, also
    ''' copies the document there. filepath is relative to filemanagerbasepath and uses "\"
    ''' separators. int_deleted 0 gives a publish record (Status A) plus the copy; any other value
    ''' gives a delete record (Status B) only. Every error is caught and logged, so one bad file
    ''' never stops the caller's loop.
    ''' </summary>
    Public Sub ocabskadorexportfile(ByVal syncid, ByVal filepath, ByVal str_project, ByVal int_deleted, ByVal sync_ocabskador_sysid)
        Try
            Dim extension As String = ""
            ' The extension is taken from the last dot to the end and includes the dot. For
            ' example, "project\P1\photo.JPG" gives ".JPG"; with no dot it stays empty.
            If InStrRev(filepath, ".") > 0 Then
                extension = Mid(filepath, InStrRev(filepath, "."))
            End If
            Dim filename As String = ""
            ' The name after the last backslash, "photo.JPG" in the example, is cut to "photo" on
            ' the next line by removing the extension's length.
            If InStrRev(filepath, "\") > 0 Then
                filename = Mid(filepath, InStrRev(filepath, "\") + 1)
            End If
            filename = Left(filename, Len(filename) - Len(extension))

            log("filepath: " & filepath)

            ' str_project2 is used only in the exported file name. The AoNr element below still
            ' carries the unchanged str_project.
            Dim str_project2 = str_project
            Dim fSplit = Split(filepath, "\")
            ' For a path such as "workorder\123\x.pdf", the second segment is the work-order id.
            ' With project "P1", str_project2 becomes "P1_123", which keeps documents of different
            ' work orders apart in the file names.
            If fSplit(0) = "workorder" Then
                ' This runs on conn4, which is separate from the connections holding the callers'
                ' open readers (conn2 and conn3).
                Dim rs As SqlClient.SqlDataReader = New SqlClient.SqlCommand("select str_project, id from workorderview with(nolock) where id = " & toSQLint(fSplit(1)), conn4).ExecuteReader
                If rs.Read Then
                    str_project2 = rs("str_project") & "_" & rs("id")
                End If
                rs.Close()
            End If

            ' Only PDF and JPEG files are exported, and the extension test ignores case. Any other
            ' file type produces nothing and no log line.
            If LCase(extension) = ".pdf" Or LCase(extension) = ".jpg" Or LCase(extension) = ".jpeg" Then

                ' The file name depends only on sysid, project and the path's hash. Re-exporting
                ' the same path therefore yields the same name, so a later delete record names the
                ' same file as the earlier publish record.
                Dim exportfile = "dormelor_dok_" & sync_ocabskador_sysid & "_" & str_project2 & "_" & Math.Abs(filepath.GetHashCode())
                ' The random suffix (0 to 999999) keeps several XML records for the same document
                ' apart, for example a publish record and a later delete record.
                Dim xmlfile As String = exportfile & "_" & Int(1000000 * Rnd()) & ".xml"

                log("exportfile: " & exportfile)

                ' Zero means the file exists and should be published. Any other value is treated
                ' as deleted.
                If int_deleted = 0 Then
                    ' A publish record needs the real file for its creation time and the copy. If
                    ' the file is gone, nothing at all is written.
                    If System.IO.File.Exists(filemanagerbasepath & filepath) Then

                        ' d is turned into text by implicit conversion, so the FileCreated and
                        ' Datum text follow the current culture's date format.
                        Dim d = System.IO.File.GetCreationTime(filemanagerbasepath & filepath)
                        ' StreamWriter with append False would truncate anyway. The delete just
                        ' clears any leftover file from an earlier failed run.
                        If System.IO.File.Exists(TEMP_FOLDER & xmlfile) Then
                            System.IO.File.Delete(TEMP_FOLDER & xmlfile)
                        End If
                        Dim MyFile As New System.IO.StreamWriter(TEMP_FOLDER & xmlfile, False, System.Text.Encoding.Default)
                        MyFile.WriteLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
                        MyFile.WriteLine("<weborderakt>")
                        MyFile.WriteLine("<FileCreated>" & d & "</FileCreated>")
                        MyFile.WriteLine("<SysId>" & sync_ocabskador_sysid & "</SysId>")
                        MyFile.WriteLine("<AoNr>" & str_project & "</AoNr>")
                        MyFile.WriteLine("<Status>A</Status> <!--A=Publicera, B=Radera-->")
                        MyFile.WriteLine("<Filnamn>" & exportfile & extension & "</Filnamn>")
                        MyFile.WriteLine("<Rubrik>" & Replace(filename, "&", "&amp;") & "</Rubrik>")
                        MyFile.WriteLine("<Text></Text>")
                        ' Characters 3-4, 6-7 and 9-10 of the date text are taken. With a layout
                        ' like "yyyy-MM-dd hh:mm:ss" these are year, month and day, giving yyMMdd.
                        ' Other culture layouts give other characters.
                        MyFile.WriteLine("<Datum>" & Mid(d, 3, 2) & Mid(d, 6, 2) & Mid(d, 9, 2) & "</Datum>") '080601
                        MyFile.WriteLine("</weborderakt>")
                        MyFile.Close()
                        ' The XML is only moved into the upload folder after it is fully written
                        ' and closed. As a result, FTPOcabskadorUpload never picks up a
                        ' half-written file.
                        System.IO.File.Move(TEMP_FOLDER & xmlfile, UPLOAD_FOLDER & "ocabskador-" & syncid & "\" & xmlfile)

                        ' File.Copy without overwrite throws if the target exists, so an earlier
                        ' copy under the same name is removed first.
                        If System.IO.File.Exists(UPLOAD_FOLDER & "ocabskador-" & syncid & "\" & exportfile & extension) Then
                            System.IO.File.Delete(UPLOAD_FOLDER & "ocabskador-" & syncid & "\" & exportfile & extension)
                        End If
                        System.IO.File.Copy(filemanagerbasepath & filepath, UPLOAD_FOLDER & "ocabskador-" & syncid & "\" & exportfile & extension)

                    Else
                        log("file missing, skipped: " & filepath)
                    End If
                Else
                    ' A delete record carries no FileCreated or Datum and copies no document, so
                    ' it does not matter whether the source file still exists.
                    If System.IO.File.Exists(TEMP_FOLDER & xmlfile) Then
                        System.IO.File.Delete(TEMP_FOLDER & xmlfile)
                    End If
                    Dim MyFile As New System.IO.StreamWriter(TEMP_FOLDER & xmlfile, False, System.Text.Encoding.Default)
                    MyFile.WriteLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
                    MyFile.WriteLine("<weborderakt>")
                    MyFile.WriteLine("<SysId>" & sync_ocabskador_sysid & "</SysId>")
                    MyFile.WriteLine("<AoNr>" & str_project & "</AoNr>")
                    MyFile.WriteLine("<Status>B</Status> <!--A=Publicera, B=Radera-->")
                    MyFile.WriteLine("<Filnamn>" & exportfile & extension & "</Filnamn>")
                    MyFile.WriteLine("<Rubrik>" & Replace(filename, "&", "&amp;") & "</Rubrik>")
                    MyFile.WriteLine("<Text></Text>")
                    MyFile.WriteLine("</weborderakt>")
                    MyFile.Close()
                    System.IO.File.Move(TEMP_FOLDER & xmlfile, UPLOAD_FOLDER & "ocabskador-" & syncid & "\" & xmlfile)

                End If
            End If
        Catch ex As Exception
            ' Failures are only logged; the caller continues with its next file or history row.
            log("ocabskadorexportfile: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Walks a folder tree under filemanagerbasepath and exports every file as live. Each folder
    ''' below a "project" or "workorder" top folder is first checked against the database for
    ''' company int_company. A failed check skips both that folder's files and everything beneath
    ''' it.
    ''' </summary>
    Public Sub ocabskadortraversefiles(ByVal syncid, ByVal path, ByVal sync_ocabskador_sysid, ByVal int_company)
        ' spath holds the path relative to filemanagerbasepath, split into segments. For example,
        ' base & "project\P1\sub" gives ("project", "P1", "sub"), so spath(1) is always the
        ' project name or work-order id, even deeper down.
        Dim spath = Split(Replace(Mid(path, Len(filemanagerbasepath) + 1), "/", "\"), "\")

        Dim export As Boolean = True
        ' The top folders themselves (UBound 0) export no files but are still descended into. A
        ' folder under any other top name keeps export True and str_project empty.
        If UBound(spath) >= 1 Then
            Dim str_project = ""
            ' Here export is True only if the project exists in this company. The lookup is
            ' repeated for every subfolder of the same project.
            If spath(0) = "project" Then
                Dim cmdp As New SqlClient.SqlCommand("select id from projectview with(nolock) where int_company = " & int_company & " and str_project = @str_project", conn3)
                cmdp.Parameters.AddWithValue("@str_project", spath(1) & "")
                Dim rs2 As SqlClient.SqlDataReader = cmdp.ExecuteReader
                export = rs2.Read
                rs2.Close()
                str_project = spath(1)
            ElseIf spath(0) = "workorder" Then
                ' The work-order folder must belong to this company. Its project name is then used
                ' as str_project for all its files.
                Dim rs2 As SqlClient.SqlDataReader = New SqlClient.SqlCommand("select str_project from workorderview with(nolock) where int_company = " & int_company & " and id = " & toSQLint(spath(1)), conn3).ExecuteReader
                If rs2.Read Then
                    str_project = rs2("str_project")
                Else
                    export = False
                End If
                rs2.Close()
            End If
            ' Files are exported as live (int_deleted 0). ocabskadorexportfile keeps only PDF and
            ' JPEG files.
            If export Then
                For Each fpath As String In System.IO.Directory.GetFiles(path)
                    Dim filepath = Replace(Mid(fpath, Len(filemanagerbasepath) + 1), "/", "\")
                    ocabskadorexportfile(syncid, filepath, str_project, 0, sync_ocabskador_sysid)
                Next
            End If
        End If

        ' Recursion happens only when the check passed, so a project or work order unknown to this
        ' company cuts off its whole subtree.
        If export Then
            For Each fpath As String In System.IO.Directory.GetDirectories(path)
                ocabskadortraversefiles(syncid, fpath, sync_ocabskador_sysid, int_company)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns template nodes into indented XML text, recursing through the element tree. Only
    ''' elements count, and an element's output name comes from its "name" attribute, not its tag.
    ''' An element without that attribute emits no tags, but its children are still processed at the
    ''' same path and indent. path collects the names: starting from "/", an "order" element with a
    ''' leaf "Nr" gives the lookup key "//order/Nr". rs supplies the field values, and several names
    ''' open nested queries whose rows feed their children instead.
    ''' </summary>
    Public Function ocabskadorXMLTree(ByRef nodelist As System.Xml.XmlNodeList, ByVal indent As Integer, ByVal path As String, ByRef rs As SqlClient.SqlDataReader, ByVal sync_ocabskador_fieldmapping As String, ByVal sync_ocabskador_projectsperfile As Integer)
        Dim str As String = ""

        ' Text, comment and declaration nodes of the template are skipped, so literal text in the
        ' template never reaches the output.
        For Each item As Object In nodelist
            If item.nodetype = System.Xml.XmlNodeType.Element Then
                Dim name As String = ""
                For Each att As Object In item.attributes
                    If att.name = "name" Then
                        name = att.value
                    End If
                Next

                ' Any child node counts, even text, so an element holding text is treated as a
                ' container with empty contents. Only elements with no children at all are looked
                ' up as fields.
                If item.hasChildnodes Then
                    Dim path2 = path
                    Dim indent2 = indent
                    ' An unnamed wrapper changes neither the path nor the indent, so its children
                    ' behave as if they sat directly in its parent.
                    If name <> "" Then
                        path2 = path2 & "/" & name
                        indent2 = indent2 + 1
                    End If

                    ' Leading whitespace is cut from a fixed literal with Left, so nesting deeper
                    ' than the literal's length gets no more indent.
                    Select Case name
                        Case "order" 'Workorder
                            Dim i As Integer = 1
                            ' Writes up to projectsperfile rows of rs, starting with the current
                            ' one, and leaves rs on the last row written. A projectsperfile below
                            ' 1 writes no order at all.
                            While i <= sync_ocabskador_projectsperfile
                                str = str & _
                                    Left("			", indent) & "<" & name & ">" & vbNewLine & _
                                    ocabskadorXMLTree(item.childnodes, indent2, path2, rs, sync_ocabskador_fieldmapping, sync_ocabskador_projectsperfile) & _
                                    Left("			", indent) & "</" & name & ">" & vbNewLine
                                ' Reading here advances the caller's reader only when another
                                ' order is to be written, so the caller's While loop continues
                                ' with the next unwritten row. If the reader runs out, template
                                ' fields after this element come out empty, because
                                ' ocabskadorfieldvalue swallows the error.
                                i = i + 1
                                If i <= sync_ocabskador_projectsperfile AndAlso rs.Read = False Then
                                    i = sync_ocabskador_projectsperfile + 1
                                End If
                            End While
                        Case "Pers" 'Timereport
                            ' The nested readers here and in the cases below run on conn3 while rs
                            ' stays open on another connection. They are keyed by the current
                            ' row's int_project0/1/2. This query returns each salesman who manages
                            ' the first work order of the project whose status is not 5, or who
                            ' has a timereport with status 1 on such a work order.
                            Dim rs2 As SqlClient.SqlDataReader = New SqlClient.SqlCommand("select * from salesman with(nolock) " & _
                                "where id = (select top 1 int_manager from workorderview with(nolock) where int_status <> " & 5 & " and int_project0 = " & rs("int_project0") & " " & _
                                "and int_project1 = " & rs("int_project1") & " " & _
                                "and int_project2 = " & rs("int_project2") & " ) " & _
                                "or exists (" & _
                                    "select top 1 id " & _
                                    "from timereportview with(nolock) " & _
                                    "where int_status = " & 1 & " " & _
                                    "and int_salesman = salesman.id " & _
                                    "and exists (" & _
                                        "select top 1 id " & _
                                        "from workorderview with(nolock) " & _
                                        "where int_status <> " & 5 & " " & _
                                        "and int_project0 = " & rs("int_project0") & " " & _
                                        "and int_project1 = " & rs("int_project1") & " " & _
                                        "and int_project2 = " & rs("int_project2") & " " & _
                                        "and id = int_workorder " & _
                                    ")" & _
                                ")", conn3).ExecuteReader
                            ' The element is repeated once per salesman, and its children read
                            ' their fields from rs2. A project without matching salesmen produces
                            ' no Pers element.
                            While rs2.Read
                                str = str & _
                                    Left("			", indent) & "<" & name & ">" & vbNewLine & _
                                    ocabskadorXMLTree(item.childnodes, indent2, path2, rs2, sync_ocabskador_fieldmapping, sync_ocabskador_projectsperfile) & _
                                    Left("			", indent) & "</" & name & ">" & vbNewLine
                            End While
                            rs2.Close()
                        Case "AoDet" 'Articleorder
                            ' Combines timereport lines (timereport status 1) and articleorder
                            ' lines of the project's work orders whose status is not 5 into one
                            ' column set. Columns that only one side has are filled with empty
                            ' text, null or 0. Union drops rows that are identical in every
                            ' column.
                            Dim cmd2 As New SqlClient.SqlCommand("select @str_project as str_project, " & _
                                    "(" & _
                                        "select top 1 str_parameter " & _
                                        "from object_value with(nolock) " & _
                                        "where int_property = (select id from object_property with(nolock) where str_name = 'article_category') " & _
                                        "and int_no = (select top 1 int_category from article with(nolock) where str_no = str_article_no) " & _
                                    ") as str_detailcode, " & _
                                    "str_article_no, " & _
                                    "str_name, " & _
                                    "dec_price, " & _
                                    "str_unit, " & _
                                    "dec_quantity, " & _
                                    "int_salesman, " & _
                                    "str_description, " & _
                                    "left(convert(varchar, time_date, 120), 10) as time_date, " & _
                                    "'' as time_out, " & _
                                    "'' as time_in, " & _
                                    "0 as dec_consumption, " & _
                                    "(select top 1 str_serialno from article with(nolock) where str_no = str_article_no) as str_serialno " & _
                                    "from timereportview with(nolock), timereport_line with(nolock) " & _
                                    "where timereportview.id = timereport_line.int_timereport " & _
                                    "and timereportview.int_status = " & 1 & " " & _
                                    "and exists (" & _
                                        "select top 1 id " & _
                                        "from workorderview with(nolock) " & _
                                        "where int_status <> " & 5 & " " & _
                                        "and int_project0 = " & rs("int_project0") & " " & _
                                        "and int_project1 = " & rs("int_project1") & " " & _
                                        "and int_project2 = " & rs("int_project2") & " " & _
                                        "and id = int_workorder " & _
                                    ") " & _
                                    "union " & _
                                    "select @str_project as str_project, " & _
                                    "(" & _
                                        "select top 1 str_parameter " & _
                                        "from object_value with(nolock) " & _
                                        "where int_property = (select id from object_property with(nolock) where str_name = 'article_category') " & _
                                        "and int_no = (select top 1 int_category from article with(nolock) where str_no = str_article_no) " & _
                                    ") as str_detailcode, " & _
                                    "str_article_no, " & _
                                    "str_name, " & _
                                    "dec_price, " & _
                                    "str_unit, " & _
                                    "dec_quantity, " & _
                                    "null as int_salesman, " & _
                                    "'' as str_description, " & _
                                    "'' as time_date, " & _
                                    "time_out, " & _
                                    "time_in, " & _
                                    "(select top 1 dec_consumption from article with(nolock) where str_no = str_article_no) as dec_consumption, " & _
                                    "(select top 1 str_serialno from article with(nolock) where str_no = str_article_no) as str_serialno " & _
                                    "from articleorderview with(nolock), articleorder_line with(nolock) " & _
                                    "where articleorderview.id = articleorder_line.int_articleorder " & _
                                    "and exists (" & _
                                        "select top 1 id " & _
                                        "from workorderview with(nolock) " & _
                                        "where int_status <> " & 5 & " " & _
                                        "and int_project0 = " & rs("int_project0") & " " & _
                                        "and int_project1 = " & rs("int_project1") & " " & _
                                        "and int_project2 = " & rs("int_project2") & " " & _
                                        "and id = int_workorder " & _
                                    ") ", conn3)
                            ' @str_project copies the current project's name into every row, so
                            ' child fields can map str_project inside AoDet. The appended "" turns
                            ' a null into an empty string.
                            cmd2.Parameters.AddWithValue("@str_project", rs("str_project") & "")
                            Dim rs2 As SqlClient.SqlDataReader = cmd2.ExecuteReader
                            While rs2.Read
                                str = str & _
                                    Left("			", indent) & "<" & name & ">" & vbNewLine & _
                                    ocabskadorXMLTree(item.childnodes, indent2, path2, rs2, sync_ocabskador_fieldmapping, sync_ocabskador_projectsperfile) & _
                                    Left("			", indent) & "</" & name & ">" & vbNewLine
                            End While
                            rs2.Close()
                        Case "AoFakt" 'Invoice
                            ' Repeats the element for every invoice row of the project, with no
                            ' status filter.
                            Dim rs2 As SqlClient.SqlDataReader = New SqlClient.SqlCommand("select * from invoiceview with(nolock) where int_project0 = " & rs("int_project0") & " " & _
                                "and int_project1 = " & rs("int_project1") & " " & _
                                "and int_project2 = " & rs("int_project2"), conn3).ExecuteReader
                            While rs2.Read
                                str = str & _
                                    Left("			", indent) & "<" & name & ">" & vbNewLine & _
                                    ocabskadorXMLTree(item.childnodes, indent2, path2, rs2, sync_ocabskador_fieldmapping, sync_ocabskador_projectsperfile) & _
                                    Left("			", indent) & "</" & name & ">" & vbNewLine
                            End While
                            rs2.Close()
                        Case "AoUE" 'Leverantörsfaktura
                            ' Supplier invoices are limited to status 3.
                            Dim rs2 As SqlClient.SqlDataReader = New SqlClient.SqlCommand("select * from supplierinvoiceviewall with(nolock) where int_status = " & 3 & " and int_project0 = " & rs("int_project0") & " " & _
                                "and int_project1 = " & rs("int_project1") & " " & _
                                "and int_project2 = " & rs("int_project2"), conn3).ExecuteReader
                            While rs2.Read
                                str = str & _
                                    Left("			", indent) & "<" & name & ">" & vbNewLine & _
                                    ocabskadorXMLTree(item.childnodes, indent2, path2, rs2, sync_ocabskador_fieldmapping, sync_ocabskador_projectsperfile) & _
                                    Left("			", indent) & "</" & name & ">" & vbNewLine
                            End While
                            rs2.Close()
                        Case "Kontakt" 'Skip Kontakt (We have no information on that in Melroro)

                        ' Named elements get their tags around the children. Unnamed ones pass
                        ' their children through at the same indent. Either way the children keep
                        ' reading from the same rs.
                        Case Else
                            If name <> "" Then
                                str = str & Left("			", indent) & "<" & name & ">" & vbNewLine
                            End If
                            str = str & ocabskadorXMLTree(item.childnodes, indent2, path2, rs, sync_ocabskador_fieldmapping, sync_ocabskador_projectsperfile)
                            If name <> "" Then
                                str = str & Left("			", indent) & "</" & name & ">" & vbNewLine
                            End If
                    End Select

                Else
                    ' A leaf with no name attribute produces nothing. The lookup key is the
                    ' parent's path plus this name.
                    If name <> "" Then
                        str = str & Left("			", indent) & "<" & name & ">" & _
                                ocabskadorfieldvalue(path & "/" & name, rs, sync_ocabskador_fieldmapping) & _
                                "</" & name & ">" & vbNewLine
                    End If
                End If
            End If
        Next

        Return str
    End Function

    ''' <summary>
    ''' Returns the escaped value of the database column mapped to path, or an empty string. The
    ''' mapping text holds one "path=column" entry per line. Paths match ignoring case but not
    ''' surrounding spaces, and the first matching line wins. Any error, such as an unknown column
    ''' or a null value, is swallowed and also gives an empty string.
    ''' </summary>
    Public Function ocabskadorfieldvalue(ByVal path, ByRef rs, ByVal sync_ocabskador_fieldmapping)
        Dim str As String = ""
        Try
            ' Lines are split on vbNewLine (CR LF), so a mapping separated by bare LF is read as
            ' one line.
            Dim spath = Split(sync_ocabskador_fieldmapping, vbNewLine)
            For Each item As String In spath
                If LCase(path) = LCase(Split(item, "=")(0)) Then
                    ' The column name is the text between the first and second "=" of the line.
                    ' The & escape must run first; otherwise the "&" in the later &lt; and &gt;
                    ' would be escaped again.
                    str = Replace(Replace(Replace(rs(Split(item, "=")(1)), "&", "&amp;"), "<", "&lt;"), ">", "&gt;")
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return str
    End Function

    ''' <summary>
    ''' Uploads each file lying directly in the sync folder, one at a time. The processed\ subfolder
    ''' is not read, because GetFiles does not descend into it.
    ''' </summary>
    Public Sub FTPOcabskadorUpload(ByVal syncid As Integer, ByVal sync_ocabskador_ftp_hostname As String, ByVal sync_ocabskador_ftp_username As String, ByVal sync_ocabskador_ftp_password As String)
        For Each file As String In System.IO.Directory.GetFiles(UPLOAD_FOLDER & "ocabskador-" & syncid & "\")
            Dim filename As String = IO.Path.GetFileName(file)
            Dim s As String = ""
            ' Retries until the returned text starts with "226", the FTP reply for a completed
            ' transfer. There is no retry limit, so the sync blocks until the server accepts the
            ' file.
            While Left(s, 3) <> "226"
                Try
                    s = FTPUpload(file, "ftp://" & sync_ocabskador_ftp_hostname & "/" & filename, New System.Net.NetworkCredential(sync_ocabskador_ftp_username, sync_ocabskador_ftp_password))
                Catch ex As Exception
                    s = ex.ToString
                End Try

                log("FTP upload " & file & ": " & s)

                If Left(s, 3) <> "226" Then
                    ' 300000 ms is a five-minute wait between attempts. Exceptions are logged as
                    ' the reply text, so they are retried the same way.
                    System.Threading.Thread.Sleep(300000)
                End If
            End While

            ' XML records are kept in processed\, replacing an older file of the same name because
            ' File.Move will not overwrite. Copied documents are deleted after sending. The ".xml"
            ' test is case-sensitive.
            If Right(filename, 4) = ".xml" Then
                If System.IO.File.Exists(UPLOAD_FOLDER & "ocabskador-" & syncid & "\processed\" & filename) Then
                    System.IO.File.Delete(UPLOAD_FOLDER & "ocabskador-" & syncid & "\processed\" & filename)
                End If
                System.IO.File.Move(UPLOAD_FOLDER & "ocabskador-" & syncid & "\" & filename, UPLOAD_FOLDER & "ocabskador-" & syncid & "\processed\" & filename)
            Else
                System.IO.File.Delete(UPLOAD_FOLDER & "ocabskador-" & syncid & "\" & filename)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Runs one sync configuration taken from the current rs1 row. str_parameter1 to str_parameter9
    ''' hold the FTP login, projects per file, sysid, project-type and int_project1 filters, field
    ''' mapping and XML template.
    ''' </summary>
    Public Sub syncHandlerOcabskador()
        Dim sync_ocabskador_ftp_hostname As String = rs1("str_parameter1")
        Dim sync_ocabskador_ftp_username As String = rs1("str_parameter2")
        Dim sync_ocabskador_ftp_password As String = rs1("str_parameter3")
        Dim sync_ocabskador_projectsperfile As String = rs1("str_parameter4")
        Dim sync_ocabskador_sysid As String = rs1("str_parameter5")
        Dim int_projecttype As String = rs1("str_parameter6")
        Dim sync_ocabskador_fieldmapping As String = rs1("str_parameter7")
        Dim sync_ocabskador_xmltemplate As String = rs1("str_parameter8")
        Dim str_custom1 As String = rs1("str_parameter9")


        ' Only resource types 10 and 11 do anything; any other value leaves the method without
        ' work.
        Select Case rs1("int_resourcetype")
            Case 10
                If System.IO.Directory.Exists(UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\") = False Then
                    System.IO.Directory.CreateDirectory(UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\")
                End If
                If System.IO.Directory.Exists(UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\processed\") = False Then
                    System.IO.Directory.CreateDirectory(UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\processed\")
                End If

                ' When int_status is 2 no time filter is added, so every matching project is
                ' exported. Otherwise a project is taken if it, or any of its work orders, or
                ' timereports or articleorders on its work orders, were created or modified since
                ' rs1("time_sync").
                Dim where As String = ""
                If int_status <> 2 Then
                    where = "and (time_created >= '" & rs1("time_sync") & "' " & _
                    "or time_modified >= '" & rs1("time_sync") & "' " & _
                    "or exists (" & _
                        "select top 1 id " & _
                        "from workorderview with(nolock) " & _
                        "where (" & _
                            "time_created >= '" & rs1("time_sync") & "' " & _
                            "or time_modified >= '" & rs1("time_sync") & "' " & _
                        ") " & _
                        "and int_project0 = projectview.int_project0 " & _
                        "and int_project1 = projectview.int_project1 " & _
                        "and int_project2 = projectview.int_project2 " & _
                    ") " & _
                    "or exists (" & _
                        "select top 1 id " & _
                        "from timereportview with(nolock) " & _
                        "where (" & _
                            "time_created >= '" & rs1("time_sync") & "' " & _
                            "or time_modified >= '" & rs1("time_sync") & "' " & _
                        ") " & _
                        "and exists (" & _
                            "select top 1 id " & _
                            "from workorderview with(nolock) " & _
                            "where int_project0 = projectview.int_project0 " & _
                            "and int_project1 = projectview.int_project1 " & _
                            "and int_project2 = projectview.int_project2 " & _
                            "and id = int_workorder " & _
                        ")" & _
                    ") " & _
                    "or exists (" & _
                        "select top 1 id " & _
                        "from articleorderview with(nolock) " & _
                        "where (" & _
                            "time_created >= '" & rs1("time_sync") & "' " & _
                            "or time_modified >= '" & rs1("time_sync") & "' " & _
                        ") " & _
                        "and exists (" & _
                            "select top 1 id " & _
                            "from workorderview with(nolock) " & _
                            "where int_project0 = projectview.int_project0 " & _
                            "and int_project1 = projectview.int_project1 " & _
                            "and int_project2 = projectview.int_project2 " & _
                            "and id = int_workorder " & _
                        ")" & _
                    ")" & _
                ")"
                End If

                ' Both filters are appended right after the previous text, which ends in ")" or a
                ' space, so no extra space is needed. ocabskadorintlist turns an empty or
                ' non-numeric list into "null", and "in (null)" matches no project.
                If int_projecttype <> "" Then
                    where = where & "and projectview.int_custom1 in (" & ocabskadorintlist(int_projecttype) & ")"
                End If

                If str_custom1 <> "" Then
                    where = where & "and projectview.int_project1 in (" & ocabskadorintlist(str_custom1) & ")"
                End If

                ' Besides the project columns, the query adds constant and derived columns for the
                ' template mapping. str_customer falls back to str_project when the customer
                ' number is blank or equals the company's str_trashcustomerno. The text columns
                ' come from the lowest-id work order whose status is not 5.
                query = New SqlClient.SqlCommand("select *, getdate() as time_sync, getdate() as str_filecreated, @sysid as str_sysid, 'F' as str_workordertype, 'N' as str_aodetaljer, " & _
                        "(select top 1 id from salesman with(nolock) where int_project1 = projectview.int_project1) as int_supervisor, " & _
                        "case when int_status = " & 4 & " then 'S' else 'A' end as str_projectstatus, " & _
                        "(select str_name from salesman with(nolock) where id = projectview.int_manager) as str_responsible, " & _
                        "(select str_name from object_value with(nolock) where int_property = (select id from object_property with(nolock) where str_name = 'project_custom1') and int_no = projectview.int_custom1) as str_projectjobtype, " & _
                        "(select top 1 str_customtext2 from workorderview with(nolock) where int_status <> " & 5 & " and int_project0 = projectview.int_project0 and int_project1 = projectview.int_project1 and int_project2 = projectview.int_project2 order by id) as str_keyinfo, " & _
                        "(select top 1 str_contactperson from workorderview with(nolock) where int_status <> " & 5 & " and int_project0 = projectview.int_project0 and int_project1 = projectview.int_project1 and int_project2 = projectview.int_project2 order by id) as str_contactperson, " & _
                        "(select top 1 str_contactphone from workorderview with(nolock) where int_status <> " & 5 & " and int_project0 = projectview.int_project0 and int_project1 = projectview.int_project1 and int_project2 = projectview.int_project2 order by id) as str_contactphone, " & _
                        "(select top 1 str_description from workorderview with(nolock) where int_status <> " & 5 & " and int_project0 = projectview.int_project0 and int_project1 = projectview.int_project1 and int_project2 = projectview.int_project2 order by id) as str_description, " & _
                        "str_invoice_postcode + ' ' + str_invoice_city as str_invoice_postaladdress, " & _
                        "(case when ltrim(rtrim(str_no)) = '' or str_no = (select top 1 str_trashcustomerno from company with(nolock) where id = projectview.int_company) then str_project else str_no end) as str_customer " & _
                        "from projectview with(nolock) " & _
                        "where int_company = " & rs1("int_company") & " " & _
                        "and int_status <> " & 5 & " " & _
                        where, conn2)
                ' sysid is a parameter so its text goes into every row as str_sysid unchanged.
                query.Parameters.AddWithValue("@sysid", sync_ocabskador_sysid)
                query.CommandTimeout = 120
                ' rs2 and query are shared outside this method. The 120-second timeout allows for
                ' the many correlated subqueries.
                rs2 = query.ExecuteReader
                Dim time_sync As String = ""
                ' ocabskadorXMLTree advances this same reader inside an "order" element. Each file
                ' therefore holds up to projectsperfile projects, and this loop continues with the
                ' next unwritten row. A template without "order" writes one file per project.
                While rs2.Read
                    time_sync = rs2("time_sync")

                    ' The tick count gives each file its own name, even when several are written
                    ' in the same run.
                    Dim xmlfile As String = "dormelor_" & sync_ocabskador_sysid & "_" & DateTime.UtcNow.Ticks & ".xml"

                    Dim MyFile As New System.IO.StreamWriter(TEMP_FOLDER & xmlfile, False, System.Text.Encoding.Default)
                    MyFile.WriteLine("<?xml version=""1.0"" encoding=""ISO-8859-1""?>")
                    Dim xmlDoc As New System.Xml.XmlDocument
                    ' With no resolver, external DTDs or entities named in the template are not
                    ' fetched while parsing.
                    xmlDoc.XmlResolver = Nothing
                    xmlDoc.LoadXml(sync_ocabskador_xmltemplate)
                    ' The template's own XML declaration is not an element, so it is skipped. The
                    ' file keeps only the declaration written above.
                    Dim nodelist = xmlDoc.ChildNodes
                    MyFile.Write(ocabskadorXMLTree(nodelist, 0, "/", rs2, sync_ocabskador_fieldmapping, sync_ocabskador_projectsperfile))
                    MyFile.Close()

                    ' Moving only the finished file keeps partial XML out of the upload folder.
                    System.IO.File.Move(TEMP_FOLDER & xmlfile, UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\" & xmlfile)

                End While
                rs2.Close()

                ' The upload runs after all files are built, and it returns only when every file
                ' has been sent.
                FTPOcabskadorUpload(rs1("id"), sync_ocabskador_ftp_hostname, sync_ocabskador_ftp_username, sync_ocabskador_ftp_password)

                ' time_sync is the database time from the last row read. Changes made while this
                ' run was exporting are at or after it, so the next run's >= filter still picks
                ' them up. With no rows nothing is stored.
                If time_sync <> "" Then
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & time_sync & "' where id = " & rs1("id"), conn3)
                    query.ExecuteNonQuery()
                End If

            Case 11 'Arkiv
                Dim where As String = ""
                If int_projecttype <> "" Then
                    where = where & "and projectview.int_custom1 in (" & ocabskadorintlist(int_projecttype) & ")"
                End If
                If str_custom1 <> "" Then
                    where = where & "and projectview.int_project1 in (" & ocabskadorintlist(str_custom1) & ")"
                End If

                If System.IO.Directory.Exists(UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\") = False Then
                    System.IO.Directory.CreateDirectory(UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\")
                End If
                If System.IO.Directory.Exists(UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\processed\") = False Then
                    System.IO.Directory.CreateDirectory(UPLOAD_FOLDER & "ocabskador-" & rs1("id") & "\processed\")
                End If

                ' Incremental mode sends history entries with ids above str_synckey. int_status 2
                ' instead exports every file found under the project and workorder folders.
                If int_status <> 2 Then
                    ' Only history rows whose project belongs to this company and passes both
                    ' filters are read, in id order so the saved key only moves forward.
                    rs2 = New SqlClient.SqlCommand("select filemanager_history.id, str_filepath, filemanager_history.str_project, filemanager_history.int_deleted, getdate() as time_sync " & _
                            "from filemanager_history with(nolock), projectview with(nolock) " & _
                            "where filemanager_history.id > " & toSQLint(rs1("str_synckey")) & " " & _
                            "and projectview.str_project = filemanager_history.str_project " & _
                            "and int_company = " & rs1("int_company") & " " & _
                            where & " " & _
                            "order by filemanager_history.id", conn2).ExecuteReader
                    While rs2.Read
                        ocabskadorexportfile(rs1("id"), rs2("str_filepath"), rs2("str_project"), rs2("int_deleted"), sync_ocabskador_sysid)
                        ' The key is saved after each row, so an interrupted run resumes after the
                        ' last exported entry. Records already written but not yet uploaded are
                        ' sent by the next run's folder upload.
                        query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & rs2("time_sync") & "', str_synckey = " & rs2("id") & " where id = " & rs1("id"), conn3)
                        query.ExecuteNonQuery()
                    End While
                    rs2.Close()
                Else
                    ' The highest history id and the time are read before walking the folders.
                    ' File changes made during the walk get higher ids and are sent by the next
                    ' incremental run.
                    rs2 = New SqlClient.SqlCommand("select max(id) as id, getdate() as time_sync from filemanager_history with(nolock)", conn2).ExecuteReader
                    ' This reader stays open on conn2, while the traversal queries run on conn3
                    ' and conn4.
                    ocabskadortraversefiles(rs1("id"), filemanagerbasepath & "project", sync_ocabskador_sysid, rs1("int_company"))
                    ocabskadortraversefiles(rs1("id"), filemanagerbasepath & "workorder", sync_ocabskador_sysid, rs1("int_company"))
                    If rs2.Read Then
                        query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & rs2("time_sync") & "', str_synckey = " & rs2("id") & " where id = " & rs1("id"), conn3)
                        query.ExecuteNonQuery()
                    End If
                    rs2.Close()
                End If

                FTPOcabskadorUpload(rs1("id"), sync_ocabskador_ftp_hostname, sync_ocabskador_ftp_username, sync_ocabskador_ftp_password)

        End Select
    End Sub

    ''' <summary>
    ''' Turns a comma list such as "1, 2,x" into "1,2" for an SQL IN list. Each part is trimmed and
    ''' parsed as a whole number with invariant culture; parts that fail are dropped.
    ''' </summary>
    Private Function ocabskadorintlist(ByVal list As String) As String
        Dim values As New System.Collections.Generic.List(Of String)
        For Each part As String In Split(list, ",")
            Dim n As Long
            If Long.TryParse(Trim(part), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, n) Then
                values.Add(n.ToString(System.Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        ' Returning "null" keeps the IN list valid when nothing parses, and such a list matches no
        ' rows.
        If values.Count = 0 Then
            Return "null"
        End If
        Return String.Join(",", values.ToArray())
    End Function

End Module
