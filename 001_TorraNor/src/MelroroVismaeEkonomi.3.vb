' Dispatches one external sync configuration row (rs1) by its int_resourcetype. Most cases build a
' VismaeEconomyAdapter from the row, fetch records from the remote accounting API, turn each
' record into SQL update and insert strings and pass them to UpdateDb. The dated cases stamp
' external_sync_config.time_sync as they go. Case 128 works differently: it drains the company's
' queued external_sync rows under a retry backoff and calls processEntryVismaeEkonomi for each
' one. The adapter copies the config row's columns when it is built, fetches a new bearer token
' from str_parameter1 for every request, and deserializes JSON replies into lists. Module-level
' rs1, conn2, conn3, query, rs2 and id are shared with code outside this method.
Imports Newtonsoft.Json

Partial Module MelroroVismaeEkonomi
    Public Sub syncHandlerVismaeEkonomi()
        ' rs1 must be positioned on an external_sync_config row; a resource type with no matching
        ' Case does nothing.
        Select Case rs1("int_resourcetype")
            Case 121
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                ' The flag passed is whether the row's int_status equals 2; initSync's result
                ' becomes the date argument of the fetch.
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_article")
                For Each item In asdfs.Fetch(Of Article)(dateForValue)
                    Dim updateString = item.ImportUpdateString
                    Dim insertString = item.ImportInsertString
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                    ' time_sync is stamped after every record rather than once at the end, so a
                    ' run that fails partway still records when its last record was written.
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()
                Next
            Case 122
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_customer")
                For Each item In asdfs.GetCustomer(dateForValue)
                    ' Each listed item is used only for its Id; the record that builds the SQL
                    ' strings comes from a second request per customer.
                    Dim customer = asdfs.GetCustomerDetils(item.Id)
                    Dim updateString = customer.ImportUpdateString
                    Dim insertString = customer.ImportInsertString
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()
                Next
            Case 123
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_invoice")
                For Each item In asdfs.GetInvoice(dateForValue)
                    ' As with customers, each invoice costs one extra request by Id for its full
                    ' details.
                    Dim customer = asdfs.GetInvoiceDetails(item.Id)
                    Dim updateString As String = customer.ImportUpdateString
                    Dim insertString As String = customer.ImportInsertString
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()
                Next
            Case 124
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                ' This case calls no initSync and stamps no time_sync; each price item sends empty
                ' update and insert strings to UpdateDb.
                For Each item In asdfs.GetPrice()
                    Dim updateString = ""
                    Dim insertString = ""
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                Next
            Case 125
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                For Each item In asdfs.GetPricelist()
                    Dim updateString = ""
                    Dim insertString = ""
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                Next
            Case 126
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_supplierinvoice")
                For Each item In asdfs.GetSupplierinvoice(dateForValue)
                    Dim updateString = item.ImportUpdateString
                    Dim insertString = item.ImportInsertString
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()
                Next
            Case 127
                Dim updateStrings As List(Of String)
                Dim insertStrings As List(Of String)
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_voucher")
                ' count caps the number of fiscal years synced. counter starts at 1 and rises
                ' after each year, so the loop exits when counter reaches 3, that is after two
                ' years.
                Dim count As Integer = 2
                Dim fiscalYears = asdfs.GetFiscalYear()
                Dim counter As Integer = 1
                ' Walks fiscalYears backwards from the end of the list. With five years it syncs
                ' indexes 4 and 3; with one year it syncs index 0 and stops on i <= 1; with none
                ' the body never runs.
                For i As Integer = fiscalYears.Count To 1 Step -1
                    For Each item In asdfs.GetVoucher(fiscalYears(i - 1).Id.ToString)
                        updateStrings = item.ImportUpdateString
                        insertStrings = item.ImportInsertString
                        ' Zip pairs the n-th update string with the n-th insert string and drops
                        ' any surplus from the longer list. Zip is lazy, so ToList is what makes
                        ' UpdateDb actually run for each pair.
                        Dim intResult = updateStrings.Zip(insertStrings, Function(updateString, insertString) asdfs.UpdateDb(updateString, insertString, rs1("int_status"))).ToList
                    Next
                    ' Here time_sync is stamped once per fiscal year, not once per voucher.
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()

                    counter += 1
                    If counter > count Or i <= 1 Then
                        Exit For
                    End If
                Next

            Case 128
                ' The external_sync queue is read only when an entry exists for the company;
                ' otherwise the Select ends and nothing runs.
                Dim process = MelroroSyncHandler.externalSyncToProcessExists(CInt(rs1("int_company")))
                If process = True Then
                    ' Retry backoff by int_attempts: 0 runs at once, 1 waits over 600 seconds
                    ' since time_executed, 2 over 7200, 3 over 72000, and 4 or more never matches.
                    ' Rows with int_noretry set get only their first attempt. Rows are processed
                    ' in ascending id order.
                    Dim str = "select * from external_sync with (nolock) " +
                              "where time_completed is null and int_company = @int_company " +
                              "and ( " +
                              "(isnull(int_attempts, 0) = 0) or " +
                              "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " +
                              "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " +
                              "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) " +
                              ") " +
                              "and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) " +
                              "order by int_company, id"
                    query = New SqlClient.SqlCommand(str, conn2)
                    query.Parameters.AddWithValue("@int_company", rs1("int_company"))
                    rs2 = query.ExecuteReader
                    While rs2.Read
                        ' id and int_attempts are not declared here, so they are shared state that
                        ' holds the current entry while processEntryVismaeEkonomi runs.
                        id = rs2("id")
                        int_attempts = rs2("int_attempts")
                        log("Begin processing external_sync.id: " & id)
                        Try
                            If sync_debug Then log("Starting watchdog timer")
                            syncStatus = False
                            Stopwatch.StartNew()
                            ' The attempt is counted and time_executed is set before processing,
                            ' so an entry that throws still advances along the backoff schedule
                            ' above.
                            str = "update external_sync set time_executed = getdate(), int_attempts = isnull(int_attempts, 0) + 1 where id = @id"
                            ' conn3 is used because conn2 holds the open reader rs2, and a
                            ' SqlConnection without multiple active result sets can't run another
                            ' command while a reader is open.
                            query = New SqlClient.SqlCommand(str, conn3)
                            query.Parameters.AddWithValue("@id", id)
                            query.ExecuteNonQuery()
                            Call processEntryVismaeEkonomi()
                            ' Reached only when processing didn't throw; str_synckey then records
                            ' the last external_sync id handled for this config row.
                            query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = @synckey where id = @id", conn3)
                            query.Parameters.AddWithValue("@synckey", id)
                            query.Parameters.AddWithValue("@id", rs1("id"))
                            query.ExecuteNonQuery()
                        Catch ex As Exception
                            ' The error is logged and the loop moves on to the next entry; the
                            ' attempt already counted decides when this entry is retried.
                            log(ex.ToString)
                        End Try
                    End While
                    rs2.Close()
                    Exit Sub
                End If

            Case 129
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_article")
                For Each item In asdfs.GetMelroroArticle(dateForValue)
                    Dim updateString = item.ImportUpdateString
                    Dim insertString = item.ImportInsertString
                    ' The item's CreateLink is passed to UpdateDb as a delegate bound to this
                    ' item, together with the two SQL strings.
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"), AddressOf item.CreateLink)
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()
                Next

            Case 130
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                For Each item In asdfs.GetContacts()
                    Dim updateString = ""
                    Dim insertString = ""
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                Next

            Case 131
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_supplier")
                Dim suppliers = asdfs.GetSuppliers(dateForValue)
                ' Terms of payment are fetched once, before the loop, and every supplier's string
                ' builders share them.
                Dim termsOfPayment = asdfs.GetTermsOfPayment("")
                For Each item In suppliers
                    Dim supplier = asdfs.GetSupplierDetails(item.Id)
                    Dim updateString = supplier.ImportUpdateString(termsOfPayment)
                    Dim insertString = supplier.ImportInsertString(termsOfPayment)
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()
                Next
            Case 132
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_profitcentre")
                ' SelectMany flattens every profit centre's Items into one list; the result
                ' selector keeps only the inner item.
                For Each item In asdfs.GetProfitCentres.SelectMany(Function(centre) centre.Items, Function(centre, cc) cc).ToList
                    Dim updateString = item.ImportUpdateString
                    Dim insertString = item.ImportInsertString
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()
                Next
            Case 133
                Dim asdfs = New VismaeEconomyAdapter(dsn, rs1)
                Dim dateForValue = initSync(rs1("int_status") = 2, "imported_account")
                Dim fiscalYearList = asdfs.GetFiscalYear()
                ' latestFiscalYear starts as a new instance, so IsNothing is false and the Xor
                ' reduces to the StartDate comparison. The loop keeps the year with the greatest
                ' StartDate; with an empty list, GetAccounts receives the blank instance's Id.
                Dim latestFiscalYear As New FiscalYear
                For Each fiscalYearItem In fiscalYearList
                    If IsNothing(latestFiscalYear) Xor fiscalYearItem.StartDate > latestFiscalYear.StartDate Then
                        latestFiscalYear = fiscalYearItem
                    End If
                Next
                For Each item In asdfs.GetAccounts(latestFiscalYear.Id)
                    Dim updateString = item.ImportUpdateString
                    Dim insertString = item.ImportInsertString
                    asdfs.UpdateDb(updateString, insertString, rs1("int_status"))
                    query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                    query.ExecuteNonQuery()
                Next
            ' Resource types 134 to 137 match but run nothing.
            Case 134

            Case 135

            Case 136

            Case 137
        End Select
    End Sub

    Partial Public Class VismaeEconomyAdapter
        Inherits IntegrationAdapter

        ' appSetting VismaeEkonomiApiBaseUrl of the program's config file, without it the address written here.
        Private _apiBaseUri As String = If(System.Configuration.ConfigurationManager.AppSettings("VismaeEkonomiApiBaseUrl"), "https://eaccountingapi-sandbox.test.vismaonline.com/v1/")
        ''' <summary>
        ''' Column values of the config row, keyed by column name and captured when the adapter is
        ''' built.
        ''' </summary>
        Private _params As Dictionary(Of String, Object)
        Public Sub New(ByRef dataReader As SqlClient.SqlDataReader)
            ExtractParams(dataReader)
        End Sub
        ''' <summary>
        ''' This overload creates its own connection from dsn; the connection is constructed here
        ''' but not opened.
        ''' </summary>
        Public Sub New(dsn As String, ByRef dataReader As SqlClient.SqlDataReader)
            _conn = New SqlClient.SqlConnection(dsn)
            ExtractParams(dataReader)
        End Sub
        ''' <summary>
        ''' Copies every column of the reader's current row, so the reader must already be on a row.
        ''' A duplicate column name makes Dictionary.Add throw, and SQL NULLs are stored as DBNull.
        ''' </summary>
        Private Sub ExtractParams(ByRef dataReader As SqlClient.SqlDataReader)
            _params = New Dictionary(Of String, Object)
            For i = 0 To dataReader.FieldCount - 1
                _params.Add(dataReader.GetName(i), dataReader.GetValue(i))
            Next
        End Sub

        ''' <summary>
        ''' Each read makes a new refresh-token grant through Authenticate, using the refresh token
        ''' in str_parameter1, and returns the access_token field of the reply. Nothing is cached,
        ''' so every request below costs one token exchange.
        ''' </summary>
        Private ReadOnly Property accessToken As String
            Get
                Dim requestParameters As New Dictionary(Of String, String) From {
                    {"client_id", "YOUR_CLIENT_ID"},
                    {"client_secret", "YOUR_CLIENT_SECRET"},
                    {"refresh_token", _params("str_parameter1")},
                    {"grant_type", "refresh_token"},
                    {"redirect_uri", "https://auth-sandbox.test.vismaonline.com/redirect_receiver"}
                }
                Return Me.Authenticate(requestParameters)("access_token")
            End Get
        End Property

        ''' <summary>
        ''' Issues a GET to requestItem, relative to _apiBaseUri, and always returns a List(Of T)
        ''' typed as Object, so callers must cast it. A JSON array becomes the list; any other body
        ''' is wrapped in a one-element list. An error status surfaces as a WebException.
        ''' </summary>
        Private Function GetItem(Of T)(requestItem As String) As Object
            Dim items As Object
            Dim webClient As New System.Net.WebClient()

            webClient.Headers.Add(Net.HttpRequestHeader.Authorization, $"Bearer {accessToken}")
            Dim result = webClient.DownloadData(_apiBaseUri + requestItem)

            Dim content As String = System.Text.Encoding.UTF8.GetString(result)
            ' With Ignore, JSON nulls leave target properties at their defaults instead of
            ' assigning null.
            Dim jsonSerializerSettings As New Newtonsoft.Json.JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}

            ' The test is on the raw first character, so a body with whitespace before an array
            ' would take the single-object path.
            If content.StartsWith("[") Then
                items = JsonConvert.DeserializeObject(Of List(Of T))(content, jsonSerializerSettings)
            Else
                items = New List(Of T) From {JsonConvert.DeserializeObject(Of T)(content, jsonSerializerSettings)}
            End If

            Return items
        End Function
        ''' <summary>
        ''' Writes jsonDataBytes as the body using the given method and content type, sends a new
        ''' bearer token, and returns the response body as a string. A non-success status surfaces
        ''' as a WebException from GetResponse.
        ''' </summary>
        Private Function SendRequest(uri As Uri, jsonDataBytes As Byte(), contentType As String, method As String) As String
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(uri)
            request.ContentType = contentType
            request.Method = method
            ' ContentLength must equal the number of bytes written and must be set before the
            ' request stream is opened.
            request.ContentLength = jsonDataBytes.Length
            request.Headers.Add(Net.HttpRequestHeader.Authorization, $"Bearer {Me.accessToken}")
            Dim requestStream = request.GetRequestStream()
            requestStream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
            ' Closing the request stream completes the body; GetResponse below then waits for the
            ' reply.
            requestStream.Close()
            Dim responseStream = request.GetResponse().GetResponseStream()
            Dim reader = New System.IO.StreamReader(responseStream)
            Dim resp = reader.ReadToEnd()
            reader.Close()
            responseStream.Close()
            Return resp
        End Function
    End Class

End Module
