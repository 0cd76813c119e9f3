Imports System.Net

Module MelroroPyramid

#Region "Server"

    Function serverUp() As Boolean

        ' We must be able to access
        ' pyramid accounting server

    End Function

#End Region

#Region "FTP:Download"

    ''' <summary>
    ''' Returns True only when the name holds none of the characters that
    ''' Path.GetInvalidFileNameChars reports and, once trimmed, is neither "." nor "..". Names from
    ''' the server listing are joined straight onto TEMP_FOLDER and the download folder, so this
    ''' check keeps each joined path a single file name inside those folders; "sub/x.txt" and ".."
    ''' are both rejected.
    ''' </summary>
    Private Function isPlainFileName(name As String) As Boolean
        Return name.IndexOfAny(IO.Path.GetInvalidFileNameChars()) < 0 AndAlso Trim(name) <> "." AndAlso Trim(name) <> ".."
    End Function

    Function PyramidFTPDownload(syncid As Integer, target As String, credential As NetworkCredential, sync_pyramid_ftp_hostname As String, sync_pyramid_ftp_folder_out As String) As Boolean

        MelroroCommon.log("PyramidPDFDownload")

        ' Assigning the function name sets the default result. Every early Return below passes
        ' False explicitly, and True is reached only after the listing has been read to its end.
        PyramidFTPDownload = False

        ' Declared outside the inner Try blocks so the outermost Catch can still close the stream
        ' and response of the file being fetched when an error escapes.
        Dim ftpStream As IO.Stream = Nothing
        Dim ftpResponse As FtpWebResponse = Nothing

        Try

            ' Both folders are made up front. The download folder receives every fetched file, and
            ' processed\ is where the handler's download cases later move the files they have
            ' read.
            If Not IO.Directory.Exists(DOWNLOAD_FOLDER & "pyramid\") Then
                IO.Directory.CreateDirectory(DOWNLOAD_FOLDER & "pyramid\")
            End If

            If Not IO.Directory.Exists(DOWNLOAD_FOLDER & "pyramid\processed\") Then
                IO.Directory.CreateDirectory(DOWNLOAD_FOLDER & "pyramid\processed\")
            End If

            Dim listRequest As FtpWebRequest = Nothing
            Try
                listRequest = DirectCast(WebRequest.Create(target & "work/"), FtpWebRequest)
                ' ListDirectory returns bare names, one per line, which is why the reader below
                ' takes each ReadLine as a file name.
                listRequest.Method = WebRequestMethods.Ftp.ListDirectory
                listRequest.Credentials = credential
                ' Passive mode and binary transfer are set on the listing and on every download
                ' request, so file bytes are copied without line-ending conversion.
                listRequest.UsePassive = True
                listRequest.UseBinary = True
            Catch e As Exception
                MelroroCommon.log("FTPdownload error - Create listrequest: " & e.Message)

                If listRequest IsNot Nothing Then
                    listRequest = Nothing
                End If

                Return False
            End Try

            Dim listReader As IO.StreamReader = Nothing
            Try
                ' GetResponse runs the listing. An error here, or any exception not caught by the
                ' per-file Try blocks below (for example when the local FileStream cannot be
                ' created), lands in the Catch that returns False. Files handled before that point
                ' stay moved.
                Dim listStream As IO.Stream = listRequest.GetResponse().GetResponseStream()
                listReader = New IO.StreamReader(listStream)
                While (Not listReader.EndOfStream)

                    Dim filename As String = listReader.ReadLine()

                    ' Blank lines are skipped silently. Names that fail isPlainFileName are logged
                    ' and skipped, so nothing is written locally for them and they stay in work on
                    ' the server.
                    If Not Trim(filename) = "" AndAlso Not isPlainFileName(filename) Then
                        MelroroCommon.log("FTP skipping file, " & target & "work/" & filename)
                    ElseIf Not Trim(filename) = "" Then

                        MelroroCommon.log("FTP downloading file, " & target & "work/" & filename)

                        ' Delete the file in temp folder...
                        If IO.File.Exists(TEMP_FOLDER & filename) Then
                            ' Removes a stale local copy, such as a partial file left when an
                            ' earlier copy loop failed for the same name.
                            IO.File.Delete(TEMP_FOLDER & filename)
                        End If

                        ' The local file is opened before the request is made. Each failure branch
                        ' below must therefore close it before Continue While, or the file stays
                        ' locked and the next attempt at this name could not delete or recreate
                        ' it.
                        Dim localFileStream As IO.FileStream = New IO.FileStream(TEMP_FOLDER & filename, IO.FileMode.Create)
                        Dim ftpWebRequestGet As FtpWebRequest = DirectCast(WebRequest.Create(target & "work/" & filename), FtpWebRequest)
                        ftpWebRequestGet.Method = WebRequestMethods.Ftp.DownloadFile
                        ftpWebRequestGet.Credentials = credential
                        ftpWebRequestGet.UsePassive = True
                        ftpWebRequestGet.UseBinary = True

                        ' Request file
                        Try
                            ' Cleared first so the Catch only closes a response from this request,
                            ' never one left over from the previous file.
                            ftpResponse = Nothing
                            ftpResponse = DirectCast(ftpWebRequestGet.GetResponse(), FtpWebResponse)
                        Catch e As Exception
                            If ftpResponse IsNot Nothing Then
                                ftpResponse.Close()
                            End If
                            MelroroCommon.log("FTPdownload error - FtpWebResponse: " & e.Message)
                            localFileStream.Close()
                            Continue While
                        End Try

                        ' Open a stream
                        Try
                            ' Getting the stream can fail separately from getting the response.
                            ' Both failure paths close the response and the local file and then
                            ' move on to the next name.
                            ftpStream = ftpResponse.GetResponseStream()
                        Catch e As Exception
                            If ftpStream IsNot Nothing Then
                                ftpStream.Close()
                            End If
                            MelroroCommon.log("FTPdownload error - ftpStream: " & e.Message)
                            ftpResponse.Close()
                            localFileStream.Close()
                            Continue While
                        End Try

                        Dim fileSize As Long = ftpResponse.ContentLength

                        ' CopyStream (Read Write)
                        Dim bufferSize As Integer = 2048
                        Dim size As Integer
                        ' Copies in 2048-byte chunks until Read returns 0. A 5000-byte file is
                        ' read as 2048, 2048 and 904 bytes, and the following 0 ends the loop.
                        Dim buffer As Byte() = New [Byte](bufferSize - 1) {}
                        Try
                            Try
                                size = ftpStream.Read(buffer, 0, bufferSize)
                                While (size > 0)
                                    localFileStream.Write(buffer, 0, size)
                                    size = ftpStream.Read(buffer, 0, bufferSize)
                                End While
                            Catch e As Exception
                                MelroroCommon.log("FTPdownload error - buffer reader: " & e.Message)
                                ' Continue While inside this Try still runs the Finally first, so
                                ' both streams are closed. The partial file stays in TEMP_FOLDER
                                ' and is neither moved to the download folder nor renamed on the
                                ' server.
                                Continue While
                            End Try
                        Finally
                            ftpStream.Close()
                            localFileStream.Close()
                        End Try

                        ' Delete the file in downloaded folder...
                        If IO.File.Exists(DOWNLOAD_FOLDER & "pyramid\" & filename) Then
                            ' File.Move throws when the destination exists, so an older download
                            ' of the same name is removed first and the new copy replaces it.
                            IO.File.Delete(DOWNLOAD_FOLDER & "pyramid\" & filename)
                        End If

                        ' Move the file from temp to download folder...
                        Try
                            ' If the move fails, the server rename below is skipped. The file then
                            ' stays in work and is listed and fetched again on the next call.
                            IO.File.Move(TEMP_FOLDER & filename, DOWNLOAD_FOLDER & "pyramid\" & filename)
                        Catch e As Exception
                            MelroroCommon.log("FTPdownload error - Move the file: " & e.Message)
                            Continue While
                        End Try

                        ' Move the file to processed...
                        Try
                            ' Removes an earlier copy of the same name from proc before the
                            ' rename, so a file name that was downloaded and archived before can
                            ' be archived again.
                            If FTPFileExists("ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_out & "/proc/" & filename, credential) Then

                                FTPDelete("ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_out & "/proc/" & filename, credential)
                            End If

                            ' FTPRename receives the target as a path from the server root
                            ' ("/out/proc/name") and the source as the full URI of the file in
                            ' work. A failure is only logged: the local copy is already in the
                            ' download folder, but the server file stays in work and is downloaded
                            ' again on the next call.
                            FTPRename("/" & sync_pyramid_ftp_folder_out & "/proc/" & filename, "ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_out & "/work/" & filename, credential)

                        Catch e As Exception
                            MelroroCommon.log("FTPdownload error - Rename: " & e.Message)
                        End Try

                    End If

                End While

                ' Reached once the listing has been read to its end; the function then falls
                ' through to Return True.
                listReader.Close()
            Catch e As Exception
                ' The normal Close at the end of the loop was skipped on this path, so the list
                ' reader is closed here before the call reports False.
                MelroroCommon.log("FTPdownload error - StreamReader: " & e.Message)
                If listReader IsNot Nothing Then
                    listReader.Close()
                End If
                If listReader IsNot Nothing Then
                    listReader.Dispose()
                End If

                Return False
            End Try
        Catch e As Exception
            ' Catches failures outside the listing block, such as creating the local folders, and
            ' closes whatever stream and response were last assigned. Each close has its own Try
            ' so that a failure in one does not stop the other.
            MelroroCommon.log("FTPdownload error: " & e.Message)
            If ftpStream IsNot Nothing Then
                Try
                    ftpStream.Close()
                    ftpStream.Dispose()
                Catch e1 As Exception
                    MelroroCommon.log("FTPdownload error - close and dispose of ftp stream: " & e1.Message)
                End Try
            End If

            If ftpResponse IsNot Nothing Then
                Try
                    ftpResponse.Close()
                Catch e1 As Exception
                    MelroroCommon.log("FTPdownload error - close response object: " & e1.Message)
                End Try
            End If
            Return False
        End Try

        ' True means the listing was read to the end, not that every listed file was fetched,
        ' moved and archived.
        Return True

    End Function

#End Region

#Region "FTP:Upload"

    ''' <summary>
    ''' Sends every file found directly in UPLOAD_FOLDER\pyramid\ to the server's build folder,
    ''' renames it on the server into work, and then moves the local file into processed\. Because
    ''' the upload targets build and the rename comes afterwards, a file only shows up under work
    ''' once its whole upload has finished. The text returned by FTPUpload and FTPRename is judged
    ''' by its first three characters.
    ''' </summary>
    Sub PyramidFTPUpload(syncid As Integer, sync_pyramid_ftp_hostname As String, sync_pyramid_ftp_username As String, sync_pyramid_ftp_password As String, sync_pyramid_ftp_folder_in As String)

        MelroroCommon.log("PyramidFTPUpload")

        ' GetFiles without a search option lists only the top folder, so files already moved into
        ' processed\ are not sent again.
        For Each path As String In IO.Directory.GetFiles(UPLOAD_FOLDER & "pyramid\")

            MelroroCommon.log("Path: " & path)

            Dim file As String = IO.Path.GetFileName(path)

            MelroroCommon.log("File: " & file)

            ' Reset for each file so the upload loop below always runs at least once, even when
            ' the previous file ended on a "250" reply.
            Dim res As String = ""

            ' Repeats the upload until the reply starts with "226", the FTP reply for a completed
            ' transfer. Any other reply is logged and the upload is tried again at once. An
            ' exception ends the whole Sub, leaving this file and all remaining files in the
            ' upload folder.
            Do Until Left(res, 3) = "226"

                Try
                    res = FTPUpload(path, "ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_in & "/build/" & file, New NetworkCredential(sync_pyramid_ftp_username, sync_pyramid_ftp_password))
                Catch ex As Exception
                    MelroroCommon.log("Error PyramidFTPUpload - Upload: " & ex.Message)
                    res = ex.ToString
                    Exit Sub
                End Try

                If Not Left(res, 3) = "226" Then
                    MelroroCommon.log("FTP upload " & path & ": " & res)
                End If

            Loop

            ' On entry res still starts with "226", so the body runs at least once. "250" is the
            ' FTP reply for a completed file action.
            Do Until Left(res, 3) = "250"

                Try
                    res = FTPRename("/" & sync_pyramid_ftp_folder_in & "/work/" & file, "ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_in & "/build/" & file, New NetworkCredential(sync_pyramid_ftp_username, sync_pyramid_ftp_password))
                Catch ex As Exception
                    MelroroCommon.log("Error PyramidFTPUpload - Rename: " & ex.Message)
                    res = ex.ToString
                End Try

                ' A rename that does not return "250", including one that threw, moves straight on
                ' to the next file. The local file is then not moved to processed\, and the
                ' uploaded copy remains in build on the server.
                If Not Left(res, 3) = "250" Then
                    MelroroCommon.log("FTP rename " & path & ": " & res)
                    Continue For
                End If

            Loop

            ' File.Move throws on an existing destination, so an earlier processed copy with the
            ' same name is deleted first.
            If System.IO.File.Exists(UPLOAD_FOLDER & "pyramid\processed\" & file) Then
                System.IO.File.Delete(UPLOAD_FOLDER & "pyramid\processed\" & file)
            End If

            Try
                ' If this move fails, the file stays in the upload folder and is uploaded again on
                ' the next call.
                System.IO.File.Move(UPLOAD_FOLDER & "pyramid\" & file, UPLOAD_FOLDER & "pyramid\processed\" & file)
            Catch ex As Exception
                MelroroCommon.log("Error PyramidFTPUpload - Move: " & ex.Message)
            End Try

        Next

    End Sub

#End Region

#Region "Handler"

    ''' <summary>
    ''' Runs one sync job whose settings are read from rs1 by column name. int_resourcetype picks
    ''' the case. Case 19 writes unexported supplier invoices into text files and uploads them.
    ''' Cases 20 to 24 each call PyramidFTPDownload and then import only the downloaded files whose
    ''' names start with their own prefix. Every download fetches all files in work, so files meant
    ''' for another case wait in DOWNLOAD_FOLDER\pyramid\ until that case runs.
    ''' </summary>
    Sub syncHandlerPyramid()

        ' str_parameter1 to 3 hold the host name, user and password used for every FTP call.
        ' Parameters 5 and 6 are the folders under the host root that are used for upload and
        ' download.
        Dim sync_pyramid_ftp_hostname As String = rs1("str_parameter1")
        Dim sync_pyramid_ftp_username As String = rs1("str_parameter2")
        Dim sync_pyramid_ftp_password As String = rs1("str_parameter3")
        ' In case 19 this value is compared as text with filecount and so sets how many invoices
        ' go into one file. With "50", the 51st invoice starts a new file. A value such as "050",
        ' "" or text never equals CStr(filecount), so all invoices then go into a single file.
        Dim sync_pyramid_document_type As String = rs1("str_parameter4")
        Dim sync_pyramid_ftp_folder_in As String = rs1("str_parameter5")
        Dim sync_pyramid_ftp_folder_out As String = rs1("str_parameter6")

        ' A resource type outside 19 to 24 matches no case, and the call does nothing beyond
        ' reading the parameters.
        Select Case rs1("int_resourcetype")
            ' The query reads invoices of the job's company from supplierinvoiceview with
            ' int_status 3 and int_exported 0, in id order. For str_type_of_invoice 'K' the total
            ' and VAT are negated, so a total of 100 is written as -100. time_sync is the server
            ' clock at query time, and every row returns the same value.
            Case 19 ' Pyramid - Upload - Supplier invoice

                ' Make sure the following folders exist
                If Not IO.Directory.Exists(UPLOAD_FOLDER & "pyramid\") Then
                    ' The upload step reads from these folders, and each finished invoice file is
                    ' moved into the first one.
                    IO.Directory.CreateDirectory(UPLOAD_FOLDER & "pyramid\")
                End If

                If Not IO.Directory.Exists(UPLOAD_FOLDER & "pyramid\processed\") Then
                    IO.Directory.CreateDirectory(UPLOAD_FOLDER & "pyramid\processed\")
                End If

                ' Select data from sqlserver
                rs2 = New SqlClient.SqlCommand(
                    "select id, " &
                        "str_supplier_number, " &
                        "str_invoice_number, " &
                        "str_invoice_date, " &
                        "str_due_date, " &
                        "str_currency_code, " &
                        "case when str_type_of_invoice = 'K' then -dec_total else dec_total end as dec_total, " &
                        "case when str_type_of_invoice = 'K' then -dec_vat_amount else dec_vat_amount end as dec_vat_amount, " &
                        "getdate() as time_sync " &
                    "from supplierinvoiceview " &
                    "where int_company = " & rs1("int_company") & " " &
                        "and int_status = " & 3 & " " &
                        "and int_exported = 0 " &
                    "order by id",
                    conn2
                ).ExecuteReader()

                ' Define a variable to contain the last sync time (now)
                Dim time_sync As String = ""

                ' Count every line to know when it may be time to devide the doc into two parts
                Dim filecount As Integer = 0

                ' Define a variable to contain filename
                Dim filename As String = ""

                ' Declear si
                Dim si = Nothing

                ' Read every line
                Try
                ' Each invoice becomes a header line, four fixed lines and one line per invoice
                ' line, each passed through pad with width 125. The header joins "01", the
                ' supplier number and the invoice number at widths 10, 10 and 16. Next come the
                ' two dates with "-" removed and the first two characters dropped (yyyy-mm-dd
                ' gives yymmdd) at width 6, then total and VAT through padcurrency at width 12. A
                ' file is written in TEMP_FOLDER and is moved to the upload folder only after
                ' si.Close, so the upload step never picks up an open file.
                While rs2.Read()

                    ' If we need a new file
                    If filecount = 0 Or CStr(filecount) = sync_pyramid_document_type Then

                        ' If we have reached document ref
                        If CStr(filecount) = sync_pyramid_document_type Then

                            ' Clear filecount
                            filecount = 0

                            ' Close stream
                            si.Close()

                            ' Move new file from temp to ups
                            System.IO.File.Move(TEMP_FOLDER & filename, UPLOAD_FOLDER & "pyramid\" & filename)
                        End If

                        ' Define new filename
                        filename = "impinvoicepyr_" & Date.Now.Date & "_" & DateTime.UtcNow.Ticks & ".txt"

                        ' Open a new stream
                        si = New System.IO.StreamWriter(TEMP_FOLDER & filename, False, System.Text.Encoding.Default)
                    End If

                    ' Raise filecount
                    filecount += 1

                    ' Write new line to current stream
                    si.WriteLine(pad(pad("01", 10) & pad(rs2("str_supplier_number"), 10) & pad(rs2("str_invoice_number"), 16) & pad(Mid(Replace(rs2("str_invoice_date"), "-", ""), 3), 6) & pad(Mid(Replace(rs2("str_due_date"), "-", ""), 3), 6) & padcurrency(rs2("dec_total"), 12) & padcurrency(rs2("dec_vat_amount"), 12), 125))

                    ' Write AU line to current stream
                    si.WriteLine(pad("₩₩₩AU", 125))

                    ' Write AV line to current stream
                    si.WriteLine(pad("+A" & rs2("str_currency_code"), 125))

                    ' Write AY line to current stream
                    si.WriteLine(pad("-A" & padcurrency(rs2("dec_total"), 12), 125))

                    ' Write BO line to current stream
                    si.WriteLine(pad("-5" & padcurrency(rs2("dec_total"), 12), 125))

                    ' New sqlserver query
                    Dim rs3 As SqlClient.SqlDataReader = New SqlClient.SqlCommand(
                        "select * from supplierinvoice_line " &
                        "where int_supplierinvoice = " & rs2("id") & " " &
                        "order by id",
                        conn3
                    ).ExecuteReader

                    ' Write CB lines to current stream
                    Try
                        ' rs3 runs on conn3 and the update below runs on conn4 because rs2 is
                        ' still open on conn2, and an open SqlDataReader holds its connection
                        ' until it is closed.
                        While rs3.Read()
                            ' Null columns become "" or "0" before padding. The account number is
                            ' joined to "21" and the pair is padded to 8, so account "4010" starts
                            ' the line as "214010" within 8 characters. The amount follows at
                            ' width 12, the project at 8 and the profit centre at 4.
                            si.WriteLine(pad(pad("21" & IIf(IsDBNull(rs3("str_account_number")), "", rs3("str_account_number")), 8) & padcurrency(IIf(IsDBNull(rs3("dec_amount")), "0", rs3("dec_amount")), 12) & pad(IIf(IsDBNull(rs3("str_project")), "", rs3("str_project")), 8) & pad(IIf(IsDBNull(rs3("str_profit_centre")), "", rs3("str_profit_centre")), 4), 125))
                        End While
                    Finally
                        ' Closed in Finally so that conn3 is free for the next invoice's query
                        ' even when writing a line throws.
                        rs3.Close()
                    End Try

                    ' Fix timestamp
                    time_sync = rs2("time_sync")

                    'update exported order...
                    query = New SqlClient.SqlCommand("update supplierinvoice set int_exported = 1 where id = " & rs2("id"), conn4)
                    ' Each invoice is flagged exported right after its lines are written, so the
                    ' next run's query no longer returns it. At this point the file that holds it
                    ' is still in TEMP_FOLDER.
                    query.ExecuteNonQuery()
                End While
                ' Closed here to release conn2. The Finally below only closes it again when the
                ' loop was left by an exception.
                rs2.Close()

                ' Close the last stream (close and move)
                If filecount > 0 Then
                    ' filecount can only be 0 here when no row was read, because every rollover
                    ' sets it to 0 and then straight back to 1. A file is therefore open exactly
                    ' when filecount is above 0, and the last one is closed and moved like the
                    ' earlier ones.
                    si.Close()
                    System.IO.File.Move(TEMP_FOLDER & filename, UPLOAD_FOLDER & "pyramid\" & filename)
                End If
                Finally
                    ' On an exception these lines close the reader and the writer. Closing an
                    ' already closed StreamWriter again has no effect, so the normal path is not
                    ' disturbed. si is still Nothing only when no row was read.
                    If Not rs2.IsClosed Then rs2.Close()
                    If si IsNot Nothing Then si.Close()
                End Try

                ' Upload the file to ftp server
                PyramidFTPUpload(rs1("id"), sync_pyramid_ftp_hostname, sync_pyramid_ftp_username, sync_pyramid_ftp_password, sync_pyramid_ftp_folder_in)

                ' Update config table
                If Not time_sync = "" Then
                    ' The upload above runs even when no invoice was read, so files left in the
                    ' upload folder by earlier runs are still sent. time_sync is non-empty only
                    ' when at least one invoice row was read. It then holds the query's getdate
                    ' value as text, and only then is the config row changed.
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & time_sync & "' where id = " & rs1("id"), conn3)
                    query.ExecuteNonQuery()
                End If

            ' Each download case repeats the same steps. It fetches everything from work, then
            ' reads the matching files line by line, splits each line on "|", writes into an
            ' imported table, and moves each read file to processed\ so it is not read again. When
            ' the download returns False, none of the local files are read, including files
            ' fetched on earlier calls.
            Case 20 ' Pyramid - Download - All suppliers

                ' Dowload files based on config
                If PyramidFTPDownload(rs1("id"), "ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_out & "/", New System.Net.NetworkCredential(sync_pyramid_ftp_username, sync_pyramid_ftp_password), sync_pyramid_ftp_hostname, sync_pyramid_ftp_folder_out) = True Then

                    ' Define time_sync
                    Dim time_sync As String = ""

                    ' Itterate through every file that is downloaded
                    For Each path As String In IO.Directory.GetFiles(DOWNLOAD_FOLDER & "pyramid\")

                        ' Define file
                        Dim file As String = IO.Path.GetFileName(path)

                        ' Find file
                        If file.StartsWith("impsupplier_") Then

                            ' Open file for text read
                            Dim Reader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
                            ' A supplier is matched on company and on the first 16 characters of
                            ' field 0. A match is updated in place, and a miss is inserted with an
                            ' empty str_our_customer_number. The lookup reader runs on conn3 and
                            ' the write on conn4. The reader is closed after the write so that
                            ' conn3 is free for the next line.
                            While Not Reader.EndOfStream

                                ' Collect data from line
                                Dim data() As String = Reader.ReadLine.Split("|")
                                ' Fields up to index 7 are read, so a line with fewer fields would
                                ' throw on data(7) and is skipped. Field 0 fills both str_number
                                ' at 16 characters and str_organisation_number at 14. Fields 1, 3,
                                ' 5, 7 and 6 go to name, telephone, telephone2, bgiro and pgiro,
                                ' each cut with Left to its column width.
                                If data.Length < 8 Then Continue While

                                ' Run query
                                Dim rs2 As SqlClient.SqlDataReader = New SqlClient.SqlCommand(
                                "select id from imported_supplier where int_company = " & rs1("int_company") & " " &
                                    "and str_number = '" & toSQLstr(Left(data(0), 16)) & "'",
                                    conn3
                                ).ExecuteReader()

                                ' If exist - update
                                If rs2.Read Then

                                    ' Run query
                                    query = New SqlClient.SqlCommand(
                                        "update imported_supplier " &
                                        "set str_name = '" & toSQLstr(Left(data(1), 50)) & "', " &
                                        "str_organisation_number = '" & toSQLstr(Left(data(0), 14)) & "', " &
                                        "str_telephone = '" & toSQLstr(Left(data(3), 20)) & "', " &
                                        "str_telephone2 = '" & toSQLstr(Left(data(5), 20)) & "', " &
                                        "str_bgiro = '" & toSQLstr(Left(data(7), 34)) & "', " &
                                        "str_pgiro = '" & toSQLstr(Left(data(6), 13)) & "', " &
                                        "time_modified = getdate() " &
                                        "where int_company = " & rs1("int_company") & " " &
                                            "and id = " & rs2("id"),
                                        conn4
                                    )

                                Else

                                    ' Run query
                                    query = New SqlClient.SqlCommand(
                                        "insert into imported_supplier (" &
                                            "int_company, " &
                                            "str_number, " &
                                            "str_name, " &
                                            "str_organisation_number, " &
                                            "str_telephone, " &
                                            "str_telephone2, " &
                                            "str_bgiro, " &
                                            "str_pgiro, " &
                                            "str_our_customer_number, " &
                                            "time_created, " &
                                            "time_modified " &
                                        ") values (" &
                                            rs1("int_company") & ", " &
                                            "'" & toSQLstr(Left(data(0), 16)) & "', " &
                                            "'" & toSQLstr(Left(data(1), 50)) & "', " &
                                            "'" & toSQLstr(Left(data(0), 14)) & "', " &
                                            "'" & toSQLstr(Left(data(3), 20)) & "', " &
                                            "'" & toSQLstr(Left(data(5), 20)) & "', " &
                                            "'" & toSQLstr(Left(data(7), 34)) & "', " &
                                            "'" & toSQLstr(Left(data(6), 13)) & "', " &
                                            "'', " &
                                            "getdate(), " &
                                            "getdate()" &
                                        ")",
                                        conn4
                                    )

                                End If

                                ' Execute query
                                query.ExecuteNonQuery()

                                ' Close data reader
                                rs2.Close()

                            End While

                            ' The reader must be closed before the move, because File.Move cannot
                            ' move a file that another stream still holds open.
                            Reader.Close()

                            ' Delete the file in processed folder...
                            If IO.File.Exists(DOWNLOAD_FOLDER & "pyramid\processed\" & file) Then
                                ' File.Move throws on an existing destination, so a file of the
                                ' same name read on an earlier run is removed from processed\
                                ' first.
                                IO.File.Delete(DOWNLOAD_FOLDER & "pyramid\processed\" & file)
                            End If

                            ' Move the file from download to processed folder...
                            IO.File.Move(path, DOWNLOAD_FOLDER & "pyramid\processed\" & file)

                            ' Set only after a file has been read and moved, so the config keeps
                            ' its old time_sync when no matching file was found. Now() is turned
                            ' into text in the current culture's date format.
                            time_sync = Now()

                        End If

                    Next

                    ' Update config table
                    If Not time_sync = "" Then
                        ' Written on conn3, which is free here because every lookup reader on it
                        ' has already been closed.
                        query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & time_sync & "' where id = " & rs1("id"), conn3)
                        query.ExecuteNonQuery()
                    End If

                End If

            Case 21 ' Pyramid - Download - All accounts

                ' Dowload files based on config
                If PyramidFTPDownload(rs1("id"), "ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_out & "/", New System.Net.NetworkCredential(sync_pyramid_ftp_username, sync_pyramid_ftp_password), sync_pyramid_ftp_hostname, sync_pyramid_ftp_folder_out) = True Then

                    ' Define time_sync
                    Dim time_sync As String = ""

                    ' Itterate through every file that is downloaded
                    For Each path As String In IO.Directory.GetFiles(DOWNLOAD_FOLDER & "pyramid\")

                        ' Define file
                        Dim file As String = IO.Path.GetFileName(path)

                        ' Find file
                        If file.StartsWith("impaccountrekyl_") Then

                            ' Open file for text read
                            Dim Reader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
                            ' An account is matched on company and on the first 6 characters of
                            ' field 0. Field 2 decides the action. "1" updates the text (first 59
                            ' characters of field 1) or inserts a new row, and both set project
                            ' and profit centre allowed to 1. Any other value deletes an existing
                            ' row unless its int_nodelete is set, and does nothing when no row
                            ' exists. For example, "3010|Rent|0" deletes account 3010 if its
                            ' int_nodelete is null or 0.
                            While Not Reader.EndOfStream

                                ' Collect data from line
                                Dim data() As String = Reader.ReadLine.Split("|")
                                ' A line needs at least 3 fields, because data(2) is read for
                                ' every line; shorter lines are skipped.
                                If data.Length < 3 Then Continue While

                                ' Run query
                                Dim rs2 As SqlClient.SqlDataReader = New SqlClient.SqlCommand(
                                "select id from imported_account where int_company = " & rs1("int_company") & " " &
                                    "and str_number = '" & toSQLstr(Left(data(0), 6)) & "'",
                                    conn3
                                ).ExecuteReader

                                ' If exist - update
                                If rs2.Read Then

                                    ' Only the exact text "1" keeps or refreshes the account. "1 "
                                    ' or an empty field falls into the delete branch.
                                    If data(2) = "1" Then

                                        ' Run query
                                        query = New SqlClient.SqlCommand(
                                        "update imported_account " &
                                        "set str_text = '" & toSQLstr(Left(data(1), 59)) & "', " &
                                        "int_projectallowed = 1, " &
                                        "int_profitcentreallowed = 1, " &
                                        "time_modified = getdate() " &
                                        "where int_company = " & rs1("int_company") & " " &
                                            "and id = " & rs2("id"),
                                            conn4
                                        )

                                    Else

                                        ' Run query
                                        query = New SqlClient.SqlCommand(
                                            "delete from imported_account where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company") & " " &
                                                "and id = " & rs2("id"),
                                            conn4
                                        )

                                    End If

                                    ' Execute query
                                    query.ExecuteNonQuery()

                                Else

                                    ' A missing account is inserted only when flagged "1"; a
                                    ' delete line for an unknown account changes nothing.
                                    If data(2) = "1" Then

                                        ' Run query
                                        query = New SqlClient.SqlCommand(
                                            "insert into imported_account (" &
                                                "int_company, " &
                                                "str_number, " &
                                                "str_text, " &
                                                "int_projectallowed, " &
                                                "int_profitcentreallowed, " &
                                                "time_created, " &
                                                "time_modified " &
                                            ") values (" &
                                                rs1("int_company") & ", " &
                                                "'" & toSQLstr(Left(data(0), 6)) & "', " &
                                                "'" & toSQLstr(Left(data(1), 59)) & "', " &
                                                "1, " &
                                                "1, " &
                                                "getdate(), " &
                                                "getdate()" &
                                            ")",
                                            conn4
                                        )

                                        ' Execute query
                                        query.ExecuteNonQuery()

                                    End If

                                End If

                                ' Close data reader
                                rs2.Close()

                            End While

                            ' Same order as the supplier case: close the reader, clear any
                            ' processed copy, move the file, then record the time.
                            Reader.Close()

                            ' Delete the file in processed folder...
                            If IO.File.Exists(DOWNLOAD_FOLDER & "pyramid\processed\" & file) Then
                                IO.File.Delete(DOWNLOAD_FOLDER & "pyramid\processed\" & file)
                            End If

                            ' Move the file from download to processed folder...
                            IO.File.Move(path, DOWNLOAD_FOLDER & "pyramid\processed\" & file)

                            ' Stays empty when no file starting with "impaccountrekyl_" was found,
                            ' which leaves the config row unchanged.
                            time_sync = Now()

                        End If

                    Next

                    ' Update config table
                    If Not time_sync = "" Then
                        ' Written on conn3, which is free because every lookup reader on it has
                        ' already been closed.
                        query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & time_sync & "' where id = " & rs1("id"), conn3)
                        query.ExecuteNonQuery()
                    End If

                End If

            Case 22 ' Pyramid - Download - All departments

                ' Dowload files based on config
                If PyramidFTPDownload(rs1("id"), "ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_out & "/", New System.Net.NetworkCredential(sync_pyramid_ftp_username, sync_pyramid_ftp_password), sync_pyramid_ftp_hostname, sync_pyramid_ftp_folder_out) = True Then

                    ' Define time_sync
                    Dim time_sync As String = ""

                    ' Itterate through every file that is downloaded
                    For Each path As String In IO.Directory.GetFiles(DOWNLOAD_FOLDER & "pyramid\")

                        ' Define file
                        Dim file As String = IO.Path.GetFileName(path)

                        ' Find file
                        If file.StartsWith("impdepartmentrekyl_") Then

                            ' Open file for text read
                            Dim Reader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
                            ' Unlike the other cases, this one guards with If data.Length >= 3
                            ' instead of Continue While, but shorter lines are skipped the same
                            ' way. Profit centres are matched on company and on the first 6
                            ' characters of field 0 against str_code, and names are cut to 255
                            ' characters.
                            While Not Reader.EndOfStream

                                ' Collect data from line
                                Dim data() As String = Reader.ReadLine.Split("|")

                                ' Make sure there is enought data
                                If data.Length >= 3 Then

                                    ' Run query
                                    Dim rs2 As SqlClient.SqlDataReader = New SqlClient.SqlCommand(
                                    "select id from imported_profitcentre where int_company = " & rs1("int_company") & " " &
                                        "and str_code = '" & toSQLstr(Left(data(0), 6)) & "'",
                                        conn3
                                    ).ExecuteReader()

                                    ' If exist - update
                                    If rs2.Read Then

                                        ' "1" refreshes the name of an existing profit centre. Any
                                        ' other value deletes it unless its int_nodelete is set.
                                        If data(2) = "1" Then

                                            ' Run query
                                            query = New SqlClient.SqlCommand(
                                                "update imported_profitcentre " &
                                                "set str_name = '" & toSQLstr(Left(data(1), 255)) & "', " &
                                                "time_modified = getdate() " &
                                                "where int_company = " & rs1("int_company") & " " &
                                                    "and id = " & rs2("id"),
                                                conn4
                                            )

                                        Else

                                            ' Run query
                                            query = New SqlClient.SqlCommand(
                                                "delete from imported_profitcentre where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company") & " " &
                                                    "and id = " & rs2("id"),
                                                conn4
                                            )

                                        End If

                                        ' Execute query
                                        query.ExecuteNonQuery()

                                    Else

                                        ' A missing profit centre is inserted only when flagged
                                        ' "1"; other flags for unknown codes are ignored.
                                        If data(2) = "1" Then

                                            ' Run query
                                            query = New SqlClient.SqlCommand(
                                                "insert into imported_profitcentre (" &
                                                    "int_company, " &
                                                    "str_code, " &
                                                    "str_name, " &
                                                    "time_created, " &
                                                    "time_modified " &
                                                ") values (" &
                                                    rs1("int_company") & ", " &
                                                    "'" & toSQLstr(Left(data(0), 6)) & "', " &
                                                    "'" & toSQLstr(Left(data(1), 255)) & "', " &
                                                    "getdate(), " &
                                                    "getdate()" &
                                                ")",
                                                conn4
                                            )

                                            ' Execute query
                                            query.ExecuteNonQuery()

                                        End If

                                    End If

                                    ' Close data reader
                                    rs2.Close()

                                End If

                            End While

                            ' Closed before the move for the same reason as in the other cases:
                            ' the file cannot be moved while it is open.
                            Reader.Close()

                            ' Delete the file in processed folder...
                            If IO.File.Exists(DOWNLOAD_FOLDER & "pyramid\processed\" & file) Then
                                IO.File.Delete(DOWNLOAD_FOLDER & "pyramid\processed\" & file)
                            End If

                            ' Move the file from download to processed folder...
                            IO.File.Move(path, DOWNLOAD_FOLDER & "pyramid\processed\" & file)

                            ' Recorded per moved file, so the config time changes only when at
                            ' least one department file was read.
                            time_sync = Now()

                        End If

                    Next

                    ' Update config table
                    If Not time_sync = "" Then
                        query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & time_sync & "' where id = " & rs1("id"), conn3)
                        query.ExecuteNonQuery()
                    End If

                End If

            Case 23 ' Pyramid - Download - All objects

                ' Dowload files based on config
                If PyramidFTPDownload(rs1("id"), "ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_out & "/", New System.Net.NetworkCredential(sync_pyramid_ftp_username, sync_pyramid_ftp_password), sync_pyramid_ftp_hostname, sync_pyramid_ftp_folder_out) = True Then

                    ' Define time_sync
                    Dim time_sync As String = ""

                    ' Itterate through every file that is downloaded
                    For Each path As String In IO.Directory.GetFiles(DOWNLOAD_FOLDER & "pyramid\")

                        ' Define file
                        Dim file As String = IO.Path.GetFileName(path)

                        ' Find file
                        If file.StartsWith("impobjectrekyl_") Then

                            ' Open file for text read
                            Dim Reader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
                            ' Projects are matched on company and on the first 10 characters of
                            ' field 0 against str_code_of_project, with names cut to 50
                            ' characters. Field 2 picks update or insert for "1", and delete
                            ' otherwise, as in the account case.
                            While Not Reader.EndOfStream

                                ' Collect data from line
                                Dim data() As String = Reader.ReadLine.Split("|")
                                ' data(2) is read for every line, so lines with fewer than 3
                                ' fields are skipped.
                                If data.Length < 3 Then Continue While

                                ' Run query
                                Dim rs2 As SqlClient.SqlDataReader = New SqlClient.SqlCommand(
                                "select id from imported_project where int_company = " & rs1("int_company") & " " &
                                    "and str_code_of_project = '" & toSQLstr(Left(data(0), 10)) & "'",
                                    conn3
                                ).ExecuteReader

                                ' If exist - update
                                If rs2.Read Then

                                    ' A delete leaves rows whose int_nodelete is set to a non-zero
                                    ' value in place.
                                    If data(2) = "1" Then

                                        ' Run query
                                        query = New SqlClient.SqlCommand(
                                            "update imported_project " &
                                            "set str_name = '" & toSQLstr(Left(data(1), 50)) & "', " &
                                            "time_modified = getdate() " &
                                            "where int_company = " & rs1("int_company") & " " &
                                                "and id = " & rs2("id"),
                                            conn4
                                        )

                                    Else

                                        ' Run query
                                        query = New SqlClient.SqlCommand(
                                            "delete from imported_project where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company") & " " &
                                                "and id = " & rs2("id"),
                                            conn4
                                        )

                                    End If

                                    ' Execute query
                                    query.ExecuteNonQuery()

                                Else


                                    ' As with accounts and profit centres, an unknown project is
                                    ' only created when its flag is "1".
                                    If data(2) = "1" Then

                                        ' Run query
                                        query = New SqlClient.SqlCommand(
                                            "insert into imported_project (" &
                                                "int_company, " &
                                                "str_code_of_project, " &
                                                "str_name, " &
                                                "time_created, " &
                                                "time_modified " &
                                            ") values (" &
                                                rs1("int_company") & ", " &
                                                "'" & toSQLstr(Left(data(0), 10)) & "', " &
                                                "'" & toSQLstr(Left(data(1), 50)) & "', " &
                                                "getdate(), " &
                                                "getdate()" &
                                            ")",
                                            conn4
                                        )

                                        ' Execute query
                                        query.ExecuteNonQuery()

                                    End If

                                End If

                                ' Close data reader
                                rs2.Close()

                            End While

                            ' The file is closed before it is moved to processed\.
                            Reader.Close()

                            ' Delete the file in processed folder...
                            If IO.File.Exists(DOWNLOAD_FOLDER & "pyramid\processed\" & file) Then
                                IO.File.Delete(DOWNLOAD_FOLDER & "pyramid\processed\" & file)
                            End If

                            ' Move the file from download to processed folder...
                            IO.File.Move(path, DOWNLOAD_FOLDER & "pyramid\processed\" & file)

                            ' Stays empty when no file starting with "impobjectrekyl_" exists, so
                            ' the config row then keeps its previous time.
                            time_sync = Now()

                        End If

                    Next

                    ' Update config table
                    If Not time_sync = "" Then
                        query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & time_sync & "' where id = " & rs1("id"), conn3)
                        query.ExecuteNonQuery()
                    End If

                End If

            Case 24 ' Pyramid - Download - Finalbooking

                ' Dowload files based on config
                If PyramidFTPDownload(rs1("id"), "ftp://" & sync_pyramid_ftp_hostname & "/" & sync_pyramid_ftp_folder_out & "/", New System.Net.NetworkCredential(sync_pyramid_ftp_username, sync_pyramid_ftp_password), sync_pyramid_ftp_hostname, sync_pyramid_ftp_folder_out) = True Then

                    ' Define time_sync
                    Dim time_sync As String = ""

                    ' Itterate through every file that is downloaded
                    For Each path As String In IO.Directory.GetFiles(DOWNLOAD_FOLDER & "pyramid\")

                        ' Define file
                        Dim file As String = IO.Path.GetFileName(path)

                        ' Find file
                        If file.StartsWith("impfinalbookingrekyl_") Then

                            ' Open file for text read
                            Dim Reader As New System.IO.StreamReader(path, System.Text.Encoding.Default)
                            ' Each line carries a supplier number, an invoice number and a
                            ' document number. The update sets int_documentno only on invoices of
                            ' this company whose number is still null or 0, so the first value
                            ' received is kept and a repeated line changes nothing. For example,
                            ' "S1|INV7|4711" sets 4711 on invoice INV7 of supplier S1 if it has no
                            ' number yet. A line with no matching invoice updates no rows and is
                            ' not reported.
                            While Not Reader.EndOfStream

                                ' Collect data from line
                                Dim data() As String = Reader.ReadLine.Split("|")
                                ' Fields 0 to 2 are all read, so shorter lines are skipped.
                                If data.Length < 3 Then Continue While

                                ' Run query
                                query = New SqlClient.SqlCommand(
                                    "update supplierinvoice " &
                                    "set int_documentno = " & toSQLint(data(2)) & " " &
                                    "where int_company = " & rs1("int_company") & " " &
                                        "and isnull(int_documentno, 0) = 0 " &
                                        "and str_supplier_number = '" & toSQLstr(Left(data(0), 16)) & "' " &
                                        "and str_invoice_number = '" & toSQLstr(Left(data(1), 16)) & "'",
                                    conn4
                                )
                                ' No lookup reader is open in this case, so this update is the
                                ' only statement run for each line.
                                query.ExecuteNonQuery()

                            End While

                            ' The reader is closed first, since the file is moved right after.
                            Reader.Close()

                            ' Delete the file in processed folder...
                            If IO.File.Exists(DOWNLOAD_FOLDER & "pyramid\processed\" & file) Then
                                ' File.Move throws on an existing destination, so an older
                                ' processed copy is deleted first.
                                IO.File.Delete(DOWNLOAD_FOLDER & "pyramid\processed\" & file)
                            End If

                            ' Move the file from download to processed folder...
                            IO.File.Move(path, DOWNLOAD_FOLDER & "pyramid\processed\" & file)

                            ' Set once per moved file, so the config row changes only when at
                            ' least one final booking file was read.
                            time_sync = Now()

                        End If

                    Next

                    ' Update config table
                    If Not time_sync = "" Then
                        ' Written on conn3. Only conn4 was used for the per-line updates in this
                        ' case.
                        query = New SqlClient.SqlCommand("update external_sync_config set time_sync = '" & time_sync & "' where id = " & rs1("id"), conn3)
                        query.ExecuteNonQuery()
                    End If

                End If

        End Select

    End Sub

#End Region

End Module
