' Imports invoice PDFs from a configured folder into the imported_invoice_file table, keyed by
' company and a document number taken from each file name. SyncHandlerInvoiceFile acts only when
' the current sync record rs1 has resource type 175, and reads the folder path and company from
' that record. For each qualifying file it looks up an existing row on conn2, writes the file
' bytes through conn3 as an update or an insert, moves the file into a processed subfolder, then
' stamps time_sync on the sync record through conn2.
Imports System.IO
Imports System.Data.SqlClient

Module InvoiceFileIntegration

    Sub processEntryInvoiceFile()

    End Sub

    Sub SyncHandlerInvoiceFile()
        If rs1("int_resourcetype") = 175 Then
            ' Forward slashes become backslashes and a trailing backslash is optional, so "C:/in"
            ' and "C:\in\" both give "C:\in\processed".
            Dim strPath As String = Replace(rs1("str_parameter1"), "/", "\")
            Dim processedPath As String = strPath & IIf(strPath.EndsWith("\"), "", "\") & "processed"
            If Not Directory.Exists(processedPath) Then
                Directory.CreateDirectory(processedPath)
            End If

            Dim fileEntries As String() = Directory.GetFiles(strPath)
            For Each fileName As String In fileEntries
                Dim thefilename As String = Path.GetFileName(fileName)
                Dim int_documentno As Integer

                ' Only names ending in .pdf, in any letter case, are handled; other files, and
                ' PDFs whose derived number is not positive, stay in the source folder.
                If LCase(thefilename).EndsWith(".pdf") Then
                    int_documentno = toSQLint(numbers(thefilename))

                    If int_documentno > 0 Then
                        Dim existQuery As String = "select top 1 id from imported_invoice_file with(nolock) where int_company = @company and int_documentno = @documentno"
                        Dim existCommand As New SqlCommand(existQuery, conn2)
                        existCommand.Parameters.AddWithValue("@company", rs1("int_company"))
                        existCommand.Parameters.AddWithValue("@documentno", int_documentno)
                        Dim existReader As SqlDataReader = existCommand.ExecuteReader()
                        Dim cmd As SqlCommand

                        ' A matching row gets its blob replaced by id; otherwise a row is
                        ' inserted, keeping one row per company and document number.
                        If existReader.Read Then
                            cmd = New Data.SqlClient.SqlCommand("update imported_invoice_file set bin_invoice = @invoiceblob where id = @id", conn3)
                            cmd.Parameters.AddWithValue("@id", existReader("id"))
                        Else
                            cmd = New Data.SqlClient.SqlCommand("insert into imported_invoice_file (int_company, int_documentno, bin_invoice) values (@company, @documentno, @invoiceblob)", conn3)
                            cmd.Parameters.AddWithValue("@company", rs1("int_company"))
                            cmd.Parameters.AddWithValue("@documentno", int_documentno)
                        End If

                        ' The reader is closed before conn2 runs the time_sync update below, since
                        ' a connection normally cannot run another command while a reader is open
                        ' on it.
                        existReader.Close()

                        Dim fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                        Dim length As Int32 = Convert.ToInt32(fs.Length)
                        Dim input(length - 1) As [Byte]
                        fs.Read(input, 0, length)
                        fs.Close()

                        Dim param As New Data.SqlClient.SqlParameter("@invoiceblob", System.Data.SqlDbType.Binary, input.Length, System.Data.ParameterDirection.Input.ToString)
                        param.Value = input
                        cmd.Parameters.Add(param)
                        cmd.ExecuteNonQuery()

                        ' File.Move fails when the target already exists, so an older copy in
                        ' processed is deleted first.
                        If File.Exists(processedPath & "\" & thefilename) Then
                            File.Delete(processedPath & "\" & thefilename)
                        End If

                        File.Move(fileName, processedPath & "\" & thefilename)

                        ' time_sync is updated after each imported file, not once per run.
                        query = New SqlCommand("update external_sync_config set time_sync = getdate() where id = @id", conn2)
                        query.Parameters.AddWithValue("@id", rs1("id"))
                        query.ExecuteNonQuery()
                    End If
                End If
            Next
        End If
    End Sub
End Module
