''' <summary>
''' Imports and exports delimited text files against the database for the sync configuration row
''' held in rs1. Resource type 193 imports: each line of every matching file is parsed with a
''' %%column%% template and upserted into a table, then the file is moved to a "processed"
''' subfolder. Resource type 194 exports: up to 1000 work orders newer than the stored sync key are
''' written to files built from templates, and the key is advanced row by row. Both branches write
''' their errors to the log and to the config row's str_syncerror instead of throwing.
''' </summary>
Module MelroroImportExportGeneral

    ''' <summary>
    ''' Takes no arguments and reads the current configuration from rs1, so rs1 must already be on a
    ''' valid row. It runs commands on conn3, and the export branch also uses conn2.
    ''' </summary>
    Public Sub syncHandlerImportExportGeneral()

        ' Only types 193 and 194 are handled. Any other resource type returns without doing
        ' anything.
        If (rs1("int_resourcetype") = 193) Then
            Try
                Dim tableparameter = rs1("str_parameter1")
                Dim primaryparameter = rs1("str_parameter2")
                ' Forward slashes become backslashes and a trailing backslash is added, so the
                ' later plain concatenations such as folderparameter + "processed" form valid
                ' paths.
                Dim folderparameter As String = Replace(rs1("str_parameter3"), "/", "\")
                If Not Right(folderparameter, 1) = "\" Then folderparameter += "\"
                Dim fileparameter = rs1("str_parameter4")
                Dim formatparameter = rs1("str_parameter5")
                Dim mappingparameter = rs1("str_parameter7")
                Dim formatstringparameter = rs1("str_parameter8")

                ' The destination for finished files is created before any file is read, so the
                ' moves after each file cannot fail for a missing folder.
                If Not IO.Directory.Exists(folderparameter + "processed") Then
                    IO.Directory.CreateDirectory(folderparameter + "processed")
                End If

                Dim formatcolumns As New List(Of String)
                ' Collects each %%name%% placeholder in order. Names may use only lowercase
                ' letters, digits, _, #, $ and commas, because the match is case-sensitive. For
                ' example, "%%int_id%%;%%str_name,str_alias%%" gives "%%int_id%%" and
                ' "%%str_name,str_alias%%".
                formatcolumns = (From m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(formatstringparameter, "%%([a-z0-9_#$,]*)%%") Select m.Groups(0).Value).ToList
                ' Strips the %% markers, so the list index i-1 lines up with regex group i later.
                ' The example becomes "int_id" and "str_name,str_alias".
                formatcolumns = (From item In formatcolumns Select item = item.Replace("%%", "").Replace(" ", "")).ToList
                ' Every placeholder becomes a greedy capture group, and the literal text between
                ' placeholders stays as regex pattern text. The example becomes "(.*);(.*)".
                Dim formatstring As String = Text.RegularExpressions.Regex.Replace(formatstringparameter, "%%([a-z0-9_#$,]*)%%", "(.*)")

                Dim backupfilename = ""

                ' fileparameter is used as a file search pattern, such as "*.txt", in the top
                ' folder only.
                For Each filename As String In IO.Directory.GetFiles(folderparameter, fileparameter)

                    Dim filenamewithoutfolder = IO.Path.GetFileName(filename)
                    ' Keeps the extension including its dot, or "" when the name has no dot.
                    ' "data.csv" gives ".csv", which is needed to insert a timestamp before the
                    ' extension on rename.
                    Dim fileextension = If(InStrRev(filenamewithoutfolder, ".") > 0, Mid(filenamewithoutfolder, InStrRev(filenamewithoutfolder, ".")), "")

                    Using reader As New IO.StreamReader(filename, System.Text.Encoding.Default)
                    Dim headerline = True
                    While Not reader.EndOfStream
                        Dim line = reader.ReadLine()
                        ' When formatparameter is "1", the first line of each file is treated as a
                        ' header and skipped. With any other value, every line is imported.
                        If headerline = False Or Not formatparameter = "1" Then ' Header-line check
                            ' The mapping text is re-read for every line, so each row starts from
                            ' the same constant "column=value" defaults. Lines without "=" are
                            ' ignored, and the split limit of 2 lets values contain "=".
                            Dim mappings As New Dictionary(Of String, String)
                            For Each mapping In Split(mappingparameter, vbCrLf)
                                Dim mappingsplit = Split(mapping, "=", 2)
                                If UBound(mappingsplit) = 1 Then
                                    mappings(mappingsplit(0)) = mappingsplit(1)
                                End If
                            Next

                            ' The match is not anchored, so a template can match part of a line. A
                            ' line that does not match is only logged and the rest of the file
                            ' continues.
                            Dim matchformat = Text.RegularExpressions.Regex.Match(line, formatstring)

                            If Not matchformat.Success Then
                                log("externalSyncImportGeneralFile: Line not matching in " + filename + ": " + line)
                            Else

                                ' Group i fills the columns named by placeholder i. Placeholders
                                ' with an empty name, such as %%%%, discard their capture.
                                For i = 1 To matchformat.Groups.Count - 1
                                    If Not Trim(formatcolumns(i - 1)) = "" Then
                                        ' A comma-separated placeholder copies the same capture
                                        ' into several columns.
                                        For Each column As String In Split(formatcolumns(i - 1), ",")

                                            ' A $ or # anywhere in the name is a filter marker and
                                            ' is removed from the column name. With the capture
                                            ' "AB123", "str_code$" keeps the non-digits "AB" and
                                            ' "int_no#" keeps the digits "123".
                                            Dim columnsd = Replace(Replace(column, "$", ""), "#", "")
                                            Dim value = matchformat.Groups(i).Value

                                            If InStr(column, "$") > 0 Then value = Text.RegularExpressions.Regex.Replace(value, "\d", "")
                                            If InStr(column, "#") > 0 Then value = Text.RegularExpressions.Regex.Replace(value, "\D", "")

                                            ' A column that already has a value, from a mapping
                                            ' default or an earlier placeholder, gets the capture
                                            ' appended after a space. The mapping
                                            ' "str_note=Imported" plus the capture "x" gives
                                            ' "Imported x".
                                            If mappings.Keys.Contains(columnsd) Then ' Add value to mapped key
                                                mappings(columnsd) += " " + Trim(value)
                                            Else ' Add to new key
                                                mappings(columnsd) = Trim(value)
                                            End If

                                        Next
                                    End If
                                Next

                                ' Prepare information for database
                                Dim setstring As String = ""
                                ' The column and value lists are built in the same dictionary
                                ' order, so the insert lists stay aligned.
                                Dim insertcolumns As String = ""
                                Dim insertvalues As String = ""

                                For Each kv As KeyValuePair(Of String, String) In mappings
                                    ' An empty key, from a mapping line such as "=value", is left
                                    ' out of the statements.
                                    If Not kv.Key = "" Then

                                        insertcolumns &= IIf(insertcolumns = "", "", ", ") & kv.Key

                                        ' The first three characters of the column name choose the
                                        ' formatting. "int" and "dec" values go through toSQLint
                                        ' and toSQLdec without quotes. Every other column goes
                                        ' through toSQLstr and is quoted.
                                        Select Case Left(kv.Key, 3)
                                            Case "int"
                                                setstring &= IIf(setstring = "", "", ", ") & kv.Key & " = " & toSQLint(kv.Value)
                                                insertvalues &= IIf(insertvalues = "", "", ", ") & toSQLint(kv.Value)
                                            Case "dec"
                                                setstring &= IIf(setstring = "", "", ", ") & kv.Key & " = " & toSQLdec(kv.Value)
                                                insertvalues &= IIf(insertvalues = "", "", ", ") & toSQLdec(kv.Value)
                                            Case Else
                                                setstring &= IIf(setstring = "", "", ", ") & kv.Key & " = '" & toSQLstr(kv.Value) & "'"
                                                insertvalues &= IIf(insertvalues = "", "", ", ") & "'" & toSQLstr(kv.Value) & "'"
                                        End Select
                                    End If

                                Next

                                Dim wherestring As String = ""
                                ' Key names from str_parameter2 must match mapping keys exactly,
                                ' since they are not trimmed. Names that are absent are skipped.
                                ' "int_id,str_code" can give "int_id = 5 and str_code = 'A'".
                                For Each key In primaryparameter.Split(",")
                                    If mappings.ContainsKey(key) Then
                                        Select Case Left(key, 3)
                                            Case "int"
                                                wherestring &= IIf(wherestring = "", "", " and ") & key & " = " & toSQLint(mappings(key))
                                            Case "dec"
                                                wherestring &= IIf(wherestring = "", "", " and ") & key & " = " & toSQLdec(mappings(key))
                                            Case Else
                                                wherestring &= IIf(wherestring = "", "", " and ") & key & " = '" & toSQLstr(mappings(key)) & "'"
                                        End Select
                                    End If
                                Next

                                ' When no key column has a value, the whole import stops in the
                                ' outer Catch. Rows already written stay in the table, but the
                                ' current file is not moved and time_sync is not updated.
                                If wherestring = "" Then Throw New Exception("Giltiga nyckelfält saknas")

                                ' Update comes first, and the insert runs only when no row matched
                                ' the key, so repeated imports of the same line do not create
                                ' duplicates.
                                Dim query_update = New SqlClient.SqlCommand("update " & tableparameter & " set " & setstring & " where " & wherestring, conn3)

                                If query_update.ExecuteNonQuery = 0 Then
                                    Dim query_insert = New SqlClient.SqlCommand("insert into " & tableparameter & " (" & insertcolumns & ") values (" & insertvalues & ")", conn3)
                                    query_insert.ExecuteNonQuery()
                                End If
                            End If
                        End If

                        ' Cleared after the first line, so the header check can skip only line
                        ' one.
                        headerline = False
                    End While

                    reader.Close()
                    End Using

                    ' If a file of that name was already processed, the new copy gets a suffix
                    ' built from Now with ":" and "-" removed and spaces turned into "-". The
                    ' suffix goes before the extension, so the existing file is not overwritten.
                    If IO.File.Exists(folderparameter + "processed\" + filenamewithoutfolder) Then
                        IO.File.Move(filename, folderparameter + "processed\" + Left(filenamewithoutfolder, Len(filenamewithoutfolder) - Len(fileextension)) + "-" + Replace(Replace(Replace(Now, ":", ""), "-", ""), " ", "-") + fileextension)
                    Else
                        IO.File.Move(filename, folderparameter + "processed\" + filenamewithoutfolder)
                    End If

                Next

                ' Reached only when every file was handled without an exception. The date is
                ' turned into text by the current culture before it is stored.
                backupfilename = Now

                ' query is not declared in this method and is reused by later statements.
                query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" + backupfilename + "' where id = " & rs1("id"), conn3)
                query.ExecuteNonQuery()

            Catch ex As Exception
                Try
                    ' InnerException?.Message gives Nothing when there is no inner exception, and
                    ' that concatenates as empty text.
                    log("externalSyncImportGeneralFile: " + ex.Message + vbCrLf + ex.InnerException?.Message + vbCrLf + ex.StackTrace)
                    ' The error text is stored on the same config row so a failed run can be
                    ' inspected.
                    query = New SqlClient.SqlCommand("update external_sync_config set str_syncerror = '" & toSQLstr(ex.Message + vbCrLf + ex.InnerException?.Message + vbCrLf + ex.StackTrace) & "' where id = " & rs1("id"), conn3)
                    query.ExecuteNonQuery()
                Catch ex2 As Exception
                End Try
            End Try
        ElseIf (rs1("int_resourcetype") = 194) Then 'Export
            ' The export takes the output folder from str_parameter1, the filename template from
            ' str_parameter2 and the content template from str_parameter7.
            Try
                Dim folderparameter As String = Replace(rs1("str_parameter1"), "/", "\")
                If Not Right(folderparameter, 1) = "\" Then folderparameter += "\"
                Dim mappingparameter = rs1("str_parameter7")

                ' Selects the company's work orders with int_status other than 5, in ascending id
                ' order. When str_synckey is set, only ids above it are selected. Each run
                ' therefore picks up at most 1000 rows after the last exported id. The joins add
                ' the names and xmldata of the custom values, and filetimestamp is formatted like
                ' the import rename suffix so templates can use it.
                query = New SqlClient.SqlCommand("select top 1000 manager.*, pv.*, wv.*, wv.id as int_workorder, pv.id as int_project, pv.str_workingsite as str_project_workingsite, format(wv.time_start, 'yyMMdd') as time_start_short, custom1.str_name as str_custom1, custom2.str_name as str_custom2, custom3.str_name as str_custom3, custom4.str_name as str_custom4, custom5.str_name as str_custom5, custom6.str_name as str_custom6, custom7.str_name as str_custom7, custom8.str_name as str_custom8, custom9.str_name as str_custom9, custom1.str_xmldata as str_custom1_xmldata, custom2.str_xmldata as str_custom2_xmldata, custom3.str_xmldata as str_custom3_xmldata, custom4.str_xmldata as str_custom4_xmldata, custom5.str_xmldata as str_custom5_xmldata, custom6.str_xmldata as str_custom6_xmldata, custom7.str_xmldata as str_custom7_xmldata, custom8.str_xmldata as str_custom8_xmldata, custom9.str_xmldata as str_custom9_xmldata, pv_project1.str_name as str_project_project1, pv_project1.str_xmldata as str_project_project1_xmldata, pv_custom1.str_name as str_project_custom1, pv_custom2.str_name as str_project_custom2, pv_custom3.str_name as str_project_custom3, pv_custom4.str_name as str_project_custom4, pv_custom5.str_name as str_project_custom5, pv_custom6.str_name as str_project_custom6, pv_custom7.str_name as str_project_custom7, pv_custom8.str_name as str_project_custom8, pv_custom9.str_name as str_project_custom9, pv_custom1.str_xmldata as str_project_custom1_xmldata, pv_custom2.str_xmldata as str_project_custom2_xmldata, pv_custom3.str_xmldata as str_project_custom3_xmldata, pv_custom4.str_xmldata as str_project_custom4_xmldata, pv_custom5.str_xmldata as str_project_custom5_xmldata, pv_custom6.str_xmldata as str_project_custom6_xmldata, pv_custom7.str_xmldata as str_project_custom7_xmldata, pv_custom8.str_xmldata as str_project_custom8_xmldata, pv_custom9.str_xmldata as str_project_custom9_xmldata, pv.str_customtext1 as str_project_customtext1, pv.str_customtext2 as str_project_customtext2, pv.str_customtext3 as str_project_customtext3, pv.str_customtext4 as str_project_customtext4, pv.str_customtext5 as str_project_customtext5, pv.str_customtext6 as str_project_customtext6, pv.str_customtext7 as str_project_customtext7, pv.str_customtext8 as str_project_customtext8, pv.str_customtext9 as str_project_customtext9, '" + Replace(Replace(Replace(Now, ":", ""), "-", ""), " ", "-") + "' as filetimestamp" _
                                            + " from workorderview wv with (nolock)" _
                                            + " left join projectview pv with(nolock) on pv.int_project0 = wv.int_project0 and pv.int_project1 = wv.int_project1 and pv.int_project2 = wv.int_project2" _
                                            + " left join salesman manager with(nolock) on manager.id = wv.int_manager" _
                                            + " left join object_value pv_project1 with(nolock) on pv_project1.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_project1') and pv_project1.int_no = pv.int_project1" _
                                            + " left join object_value custom1 with(nolock) on custom1.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom1') and custom1.int_no = wv.int_custom1" _
                                            + " left join object_value custom2 with(nolock) on custom2.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom2') and custom2.int_no = wv.int_custom2" _
                                            + " left join object_value custom3 with(nolock) on custom3.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom3') and custom3.int_no = wv.int_custom3" _
                                            + " left join object_value custom4 with(nolock) on custom4.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom4') and custom4.int_no = wv.int_custom4" _
                                            + " left join object_value custom5 with(nolock) on custom5.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom5') and custom5.int_no = wv.int_custom5" _
                                            + " left join object_value custom6 with(nolock) on custom6.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom6') and custom6.int_no = wv.int_custom6" _
                                            + " left join object_value custom7 with(nolock) on custom7.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom7') and custom7.int_no = wv.int_custom7" _
                                            + " left join object_value custom8 with(nolock) on custom8.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom8') and custom8.int_no = wv.int_custom8" _
                                            + " left join object_value custom9 with(nolock) on custom9.int_property = (select top 1 id from object_property with(nolock) where str_name = 'workorder_custom9') and custom9.int_no = wv.int_custom9" _
                                            + " left join object_value pv_custom1 with(nolock) on pv_custom1.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom1') and pv_custom1.int_no = pv.int_custom1" _
                                            + " left join object_value pv_custom2 with(nolock) on pv_custom2.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom2') and pv_custom2.int_no = pv.int_custom2" _
                                            + " left join object_value pv_custom3 with(nolock) on pv_custom3.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom3') and pv_custom3.int_no = pv.int_custom3" _
                                            + " left join object_value pv_custom4 with(nolock) on pv_custom4.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom4') and pv_custom4.int_no = pv.int_custom4" _
                                            + " left join object_value pv_custom5 with(nolock) on pv_custom5.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom5') and pv_custom5.int_no = pv.int_custom5" _
                                            + " left join object_value pv_custom6 with(nolock) on pv_custom6.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom6') and pv_custom6.int_no = pv.int_custom6" _
                                            + " left join object_value pv_custom7 with(nolock) on pv_custom7.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom7') and pv_custom7.int_no = pv.int_custom7" _
                                            + " left join object_value pv_custom8 with(nolock) on pv_custom8.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom8') and pv_custom8.int_no = pv.int_custom8" _
                                            + " left join object_value pv_custom9 with(nolock) on pv_custom9.int_property = (select top 1 id from object_property with(nolock) where str_name = 'project_custom9') and pv_custom9.int_no = pv.int_custom9" _
                                            + " where wv.int_company = " & rs1("int_company") & " " _
                                            & "and wv.int_status <> " & 5 & " " _
                                            & IIf(IsDBNull(rs1("str_synckey")), "", "and wv.id > " & toSQLint(rs1("str_synckey"))) & " " _
                                            & "order by wv.id", conn2)
                ' The reader holds conn2 while it is open, so the per-row updates below go through
                ' conn3.
                rs2 = query.ExecuteReader
                Try

                While rs2.Read

                    ' The filename is built from the row with the insertvalues function, which is
                    ' not the string variable of the same name in the import branch. Rows that
                    ' produce the same name end up in one file.
                    Dim filename = insertvalues(rs1("str_parameter2"), rs2)

                    ' The file is opened in append mode, so existing content is kept and each row
                    ' adds to it.
                    Dim filewriter = New IO.StreamWriter(folderparameter & filename, True, System.Text.Encoding.Default)
                    filewriter.Write(insertvalues(mappingparameter, rs2))
                    filewriter.Close()

                    ' The key is advanced after each row is written. If a later row fails, the
                    ' next run resumes after the last written work order instead of writing
                    ' earlier rows again.
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = '" & rs2("int_workorder") & "' where id = " & rs1("id"), conn3)
                    query.ExecuteNonQuery()
                End While
                Finally
                ' Finally closes the reader even when a row fails, before the outer Catch logs the
                ' error.
                rs2.Close()
                End Try

            Catch ex As Exception
                Try
                    ' As in the import branch, failures are logged and stored in str_syncerror.
                    ' The empty inner Catch stops an error during that reporting from leaving the
                    ' method.
                    log("externalSyncExportGeneralFileWorkorder: " + ex.Message + vbCrLf + ex.InnerException?.Message + vbCrLf + ex.StackTrace)
                    query = New SqlClient.SqlCommand("update external_sync_config set str_syncerror = '" & toSQLstr(ex.Message + vbCrLf + ex.InnerException?.Message + vbCrLf + ex.StackTrace) & "' where id = " & rs1("id"), conn3)
                    query.ExecuteNonQuery()
                Catch ex2 As Exception
                End Try
            End Try
        End If
    End Sub
End Module
