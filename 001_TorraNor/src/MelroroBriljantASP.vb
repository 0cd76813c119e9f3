Imports System.Net
Imports OpenPop.Pop3
Imports Newtonsoft.Json
Imports TorraNor.FortnoxClass
Imports TorraNor.wsMelroro
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Data.Entity
Imports JalraTor

Module MelroroBriljantASP

    Dim lastBriljantDSN = ""

    Public Enum ProjectStorageOption As Integer
        DtTableTpr = 0
        DfTableFog = 1
    End Enum

    ' Set while MelroroBriljant runs these imports for an on-premises Briljant: the endpoint is then its OleDb connection string.
    Friend briljantOnPremises As Boolean = False

    ''' <summary>
    ''' Gives back an object that answers GetData(db, seatId, sql) with a DataTable. For an
    ''' on-premises Briljant it is an OleDb reader built from the endpoint string. Otherwise it is a
    ''' SOAP client set up with HTTP Basic credentials. Every import case in syncHandlerBriljantASP
    ''' gets its data through this function, either directly or through GetBriljantDataAndClose.
    ''' </summary>
    Function GetBriljantSoapClient(ByVal endpoint As String, ByVal username As String, ByVal password As String) As BriljantASP.BriljantASPSoap
        ' The OleDb reader takes the endpoint as its connection string and ignores username and
        ' password. No binding or credentials are built in this case.
        If briljantOnPremises Then Return New MelroroBriljant.BriljantOleDbData(endpoint)
        Dim cl As BriljantASP.BriljantASPSoapClient
        ' The Basic credentials go encrypted to an https address; an http address sends them as they are.
        Dim binding As System.ServiceModel.BasicHttpBinding = New System.ServiceModel.BasicHttpBinding(If(endpoint.StartsWith("https:", StringComparison.OrdinalIgnoreCase), System.ServiceModel.BasicHttpSecurityMode.Transport, System.ServiceModel.BasicHttpSecurityMode.TransportCredentialOnly))
        ' With the Basic credential type, the username and password set on ClientCredentials below
        ' travel in the HTTP Authorization header. This holds in both security modes chosen above.
        binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Basic
        ' 2147483647 is Int32.MaxValue. WCF rejects replies larger than this limit, and
        ' whole-table reads such as "select * from far" can return large DataTables.
        binding.MaxReceivedMessageSize = 2147483647
        ' Ten minutes allowed for sending a request before WCF gives up with a timeout exception.
        binding.SendTimeout = New TimeSpan(0, 10, 0)
        ' The endpoint string must be an absolute URI. An empty or malformed value makes
        ' EndpointAddress throw before any request is sent.
        cl = New BriljantASP.BriljantASPSoapClient(binding, New System.ServiceModel.EndpointAddress(endpoint))
        cl.ClientCredentials.UserName.UserName = username
        cl.ClientCredentials.UserName.Password = password
        Return cl
    End Function

    ' Runs one query through a client of its own and closes that client (an on-premises reader has nothing to close).
    Function GetBriljantDataAndClose(ByVal endpoint As String, ByVal username As String, ByVal password As String, ByVal db As String, ByVal seatId As Integer, ByVal sql As String) As DataTable
        ' A new client is created for every call, so nothing is shared between queries made inside
        ' loops.
        Dim client As BriljantASP.BriljantASPSoap = GetBriljantSoapClient(endpoint, username, password)
        ' The DataTable is assigned to the function name rather than returned at once, so the
        ' close on the next line still runs. If GetData throws, that close line is not reached.
        GetBriljantDataAndClose = client.GetData(db, seatId, sql)
        ' The SOAP client implements ICommunicationObject and is closed. The OleDb reader does
        ' not, so TryCast yields Nothing and the null-conditional call does nothing.
        TryCast(client, ICommunicationObject)?.Close()
    End Function

    ''' <summary>
    ''' Always throws, so the caller never continues past a call to it. The message is prefixed with
    ''' "ERROR - Briljant: ". For example, "timeout" becomes "ERROR - Briljant: timeout".
    ''' </summary>
    Sub HandleBriljantError(ByVal errorMessage As String)
        Throw New Exception("ERROR - Briljant: " & errorMessage)
    End Sub

    ''' <summary>
    ''' Runs one import or readback job chosen by a resource type number. It uses the config row in
    ''' rs1, the run mode int_status and the connections conn2 and conn3. When int_status is 2
    ''' (resync), most cases first delete the company's rows that lack int_nodelete and then insert
    ''' everything. Otherwise each source row is upserted: an update runs first, and an insert
    ''' follows when no row matched. Each case catches and logs its own errors, except where noted.
    ''' </summary>
    Sub syncHandlerBriljantASP(Optional resourceType As Integer = 0)

        ' A resourceType of 0, the default, means "use the config row's int_resourcetype". A
        ' non-zero argument overrides the config row, so a caller can run another case with the
        ' same rs1 parameters.
        Select Case If(resourceType <> 0, resourceType, rs1("int_resourcetype"))

            ' Readback: for each pending external_sync row of this company, find the document
            ' number Briljant gave the exported object and write it back. The sync row is then
            ' cleared so it is not asked for again.
            Case 239 'externalSyncImportBriljantReadbackId

                ' This case reads endpoint, username, password and seat id from str_parameter3 to
                ' str_parameter6. Other cases use slots 2 to 5, so the slot layout depends on the
                ' resource type.
                Dim briljantsSyncEndpoint As String = rs1("str_parameter3")
                Dim briljantsSyncUsername As String = rs1("str_parameter4")
                Dim briljantsSyncPassword As String = rs1("str_parameter5")
                ' This parse runs outside any Try. A non-numeric str_parameter6 throws straight
                ' out of syncHandlerBriljantASP instead of being logged like the other cases.
                Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter6"))

                Dim importedPreInvoice As Boolean

                ' conn1 stays busy with the open reader for the whole loop. Without MARS an
                ' ADO.NET connection cannot run another command while a DataReader is open on it,
                ' so the writes use separate connections.
                Dim conn1 As New SqlConnection(dsn)

                ' conn1a runs the document number updates, conn1d clears the readback flag. Each
                ' is opened and closed inside a single pass so the catch block can close whatever
                ' was left open.
                Dim conn1a As New SqlConnection(dsn)
                Dim conn1b As New SqlConnection(dsn)

                Dim conn1c As New SqlConnection(dsn)
                Dim conn1d As New SqlConnection(dsn)

                conn1.Open()

                ' Only rows still waiting for readback (int_readback = 1) of the configured
                ' company are read. The id is the external_sync key, and int_writebackid points at
                ' the local preinvoice or supplierinvoice row.
                Dim sqlString As String = "select id, int_objecttype, int_writebackid from external_sync where int_readback = 1 and int_company = " & rs1("int_company")
                Dim cmd As New SqlCommand(sqlString, conn1)
                Dim rdr As SqlDataReader = cmd.ExecuteReader()

                Dim documentno As Object
                While rdr.Read()

                    ' Reset on every row. A row counts as done only when a case below sets this
                    ' flag.
                    importedPreInvoice = False

                    Try

                        ' Object types 0, 1 and 4 have no lookup and are marked done at once.
                        ' Types 2 and 3 are done only when Briljant returns at least one matching
                        ' row. Any other value leaves the flag False, so the row stays pending.
                        Select Case rdr("int_objecttype")

                            Case 0
                                importedPreInvoice = True
                            Case 1
                                importedPreInvoice = True
                            Case 2

                                ' The exported text in ffa.fih is searched for the marker
                                ' "(id:N)", where N is this external_sync id. For id 57 the
                                ' pattern is %(id:57)%. The doubled quotes in the VB string put
                                ' double quotes around the pattern in the query sent to Briljant.
                                Dim sqlString2 As String = String.Format("select fnr as r from ffa where fih LIKE ""%(id:{0})%""", rdr("id"))
                                ' Each lookup opens and closes its own client, because it runs
                                ' once per pending row.
                                Dim dt2 As DataTable = GetBriljantDataAndClose(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword, "df", briljantsSyncSeatId, sqlString2)

                                conn1a.Open()

                                ' If several ffa rows match, each one updates the same preinvoice
                                ' row, so the last row returned decides int_documentno. No match
                                ' leaves the flag False and the sync row pending for the next run.
                                For Each row As DataRow In dt2.Rows

                                    documentno = row("r")

                                    ' The document number is passed as a parameter. The writeback
                                    ' id is concatenated into the SQL text.
                                    Dim sqlStringUpdateDate As String = "update preinvoice set int_documentno = @int_documentno where id = " & rdr("int_writebackid")
                                    query = New SqlCommand(sqlStringUpdateDate, conn1a)
                                    query.Parameters.AddWithValue("@int_documentno", documentno)
                                    query.ExecuteNonQuery()

                                    importedPreInvoice = True

                                Next

                                conn1a.Close()

                            Case 3

                                ' Supplier invoices are matched through rlf.ref4, which must equal
                                ' the external_sync id as text, in the dr database.
                                Dim sqlString2 As String = "select fnr as r from rlf where ref4 = '" & rdr("id") & "'"
                                Dim dt2 As DataTable = GetBriljantDataAndClose(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword, "dr", briljantsSyncSeatId, sqlString2)

                                conn1a.Open()
                                conn1b.Open()
                                conn1c.Open()

                                Dim documentNo2 As Object

                                For Each row As DataRow In dt2.Rows

                                    documentNo2 = row("r")

                                    ' A match sets the local supplier invoice to status 3 and
                                    ' stores the Briljant number. With several matches the last
                                    ' one wins, as in case 2.
                                    Dim sqlStringUpdateDate As String = "update supplierinvoice set int_status = " & 3 & ", int_documentno = @int_documentno where id = " & rdr("int_writebackid")
                                    query = New SqlCommand(sqlStringUpdateDate, conn1a)
                                    query.Parameters.AddWithValue("@int_documentno", documentNo2)
                                    query.ExecuteNonQuery()

                                    importedPreInvoice = True

                                Next

                                conn1a.Close()
                                conn1b.Close()
                                conn1c.Close()

                            Case 4
                                importedPreInvoice = True

                        End Select

                        ' Clearing int_readback takes the row out of the reader's filter on later
                        ' runs. Rows whose lookup found nothing keep int_readback = 1 and are
                        ' tried again.
                        If importedPreInvoice Then

                            conn1d.Open()

                            sqlString = "update external_sync set int_readback = 0 where id = " & rdr("id")

                            query = New SqlCommand(sqlString, conn1d)
                            query.ExecuteNonQuery()

                            conn1d.Close()
                        End If

                    Catch ex As Exception
                        ' An error affects only the current external_sync row. The message is
                        ' logged, any write connection left open is closed so the next row can
                        ' reopen it, and the loop continues.
                        log("ERROR externalSyncImportBriljantReadbackId: " & ex.Message.ToString)
                        If conn1a.State = ConnectionState.Open Then conn1a.Close()
                        If conn1b.State = ConnectionState.Open Then conn1b.Close()
                        If conn1c.State = ConnectionState.Open Then conn1c.Close()
                        If conn1d.State = ConnectionState.Open Then conn1d.Close()
                    End Try

                End While

                ' The reader must be closed before conn1 is closed. Both stay open for the whole
                ' loop because rows are streamed from the server.
                rdr.Close()

                conn1.Close()

            ' Imports the article table far into imported_article for this company, keyed by the
            ' article number without leading zeros.
            Case 224 'externalSyncImportBriljantArticle

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    ' Resync mode (int_status 2) empties the company's imported_article rows
                    ' first, keeping only rows where int_nodelete is set. Rows with int_nodelete
                    ' null count as deletable.
                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_article where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    ' The whole far table comes back in one GetData call on the df database. A
                    ' failure here ends the case through the outer Catch.
                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("df", briljantsSyncSeatId, "select * from far")

                    For Each row1 In dt1.Rows

                        Dim updatedRows As Integer = 0

                        ' The conversion to String throws on DBNull, which ends the whole case,
                        ' not just this row.
                        Dim articleno As String = row1("anr")

                        ' Leading zeros are dropped so "000123" and "123" become the same key
                        ' "123". An all-zero number such as "000" becomes an empty string.
                        articleno = articleno.TrimStart("0")

                        Dim sqlString As String = ""

                        If int_status <> 2 Then

                            ' Right(…, 16) keeps the last 16 characters, so a 20-character number
                            ' loses its first 4. The same key is used in the insert, so update and
                            ' insert stay consistent. Appending "" to namn turns DBNull into an
                            ' empty string before Left cuts it to 50 characters.
                            sqlString = "update imported_article set dec_pricebuy = '" & toSQLdec(row1("inpris")) & "', " _
                     & "str_name = '" & toSQLstr(Left(row1("namn") & "", 50)) & "' " _
                     & "where str_no = '" & toSQLstr(Left(Microsoft.VisualBasic.Right(articleno, 16), 50)) & "' " _
                     & "and int_company = " & rs1("int_company")

                            ' In resync this update is skipped because updatedRows stays 0, so
                            ' every far row goes straight to the insert.
                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If

                        ' ExecuteNonQuery returns the number of affected rows. Zero means no row
                        ' had this key, so a new one is inserted.
                        If updatedRows = 0 Then

                            sqlString = "insert into imported_article (str_no, dec_pricebuy, str_name, int_company) values ('" & toSQLstr(Left(Microsoft.VisualBasic.Right(articleno, 16), 50)) & "', '" & toSQLdec(row1("inpris")) & "', " _
                                & "'" & toSQLstr(Left(row1("namn") & "", 50)) & "', " & rs1("int_company") & ")"

                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If


                        ' More than one affected row means duplicates already exist for the key.
                        ' The write still happens to all of them; only a warning is logged.
                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantArticle: updatedRows = " & updatedRows & " on " & sqlString)
                        End If

                        z = z + 1

                        ' The config's time_sync is refreshed after every row. If a later row
                        ' fails, the stamp reflects the last row that got through.
                        Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmd4.ExecuteNonQuery()

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantArticle: " & ex.Message.ToString)

                End Try

            ' Imports the customer table rku (database dr) into imported_customer. Invoice
            ' postcode and city are derived from kadr3, and a price list is chosen per customer.
            Case 225

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_customer where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select * from rku")

                    For Each row1 In dt1.Rows

                        ' Runs of two spaces are collapsed once, so "123  45 Town" becomes "123 45
                        ' Town". An empty kadr3 stays empty.
                        Dim address As String = If(row1("kadr3") = "", "", Replace(row1("kadr3"), "  ", " "))
                        ' Finds the first postcode of three digits, an optional space and two
                        ' digits. In "123 45 Town" it is "123 45". Without a match, Value is ""
                        ' and an empty postcode is stored.
                        Dim zipcodeMatch As String = Regex.Match(address, "\d{3}\s?\d{2}").Value
                        Dim arr() As String = Regex.Split(address.ToString(), "\s")
                        ' The city is the last whitespace-separated token if it has a word
                        ' character. For "123 45 Town" that is "Town", and for an empty address
                        ' Split yields one empty token, so the city is "". An address ending in
                        ' the postcode gives its last digits, e.g. "45".
                        Dim city As String = If(Regex.IsMatch(arr.Last, "\w+"), arr.Last, "")

                        ' The customer's own price list code comes from pkod. Only when it is
                        ' empty does the lookup below choose one.
                        Dim customerid As String = row1("pkod")

                        ' A fresh context per customer checks whether imported_pricelist holds a
                        ' list whose number equals this customer number in the same company. If
                        ' so, that number is used as the price list, otherwise
                        ' customer_default_pricelist.
                        If String.IsNullOrEmpty(customerid) Then
                            Using db = New JalraTor.Models.MelroroContext(dsn)
                                Dim customerno As String = row1("knr")
                                Dim companyno As Integer = rs1("int_company")
                                If db.imported_pricelist.Where(Function(x) x.str_no = customerno And x.int_company = companyno).Any() Then
                                    customerid = row1("knr")
                                Else
                                    customerid = customer_default_pricelist
                                End If
                            End Using
                        End If

                        Dim updatedRows As Integer = 0

                        Dim sqlString As String = ""

                        If int_status <> 2 Then

                            ' int_buildservice is forced to 0 and str_discount_agreement to empty
                            ' on every update. The update and insert below set the same columns
                            ' with the same limits, so a row looks the same whichever statement
                            ' wrote it.
                            sqlString = "update imported_customer set " _
                            & "str_corporateno = '" & toSQLstr(Left(row1("orgnr") & "", 15)) & "', " _
                            & "str_assigner = '" & toSQLstr(Left(row1("knamn") & "", 50)) & "', " _
                            & "str_invoice_name = '" & toSQLstr(Left(row1("ref1") & "", 100)) & "', " _
                            & "str_invoice_address1 = '" & toSQLstr(Left(row1("kadr1") & "", 50)) & "', " _
                            & "str_invoice_address2 = '" & toSQLstr(Left(row1("kadr2") & "", 50)) & "', " _
                            & "str_invoice_postcode = '" & toSQLstr(Left(zipcodeMatch, 20)) & "', " _
                            & "str_invoice_city = '" & toSQLstr(Left(city, 50)) & "', " _
                            & "str_invoice_phone = '" & toSQLstr(Left(row1("tel") & "", 50)) & "', " _
                            & "str_pricelist = '" & toSQLstr(Left(customerid, 50)) & "', " _
                            & "str_invoice_mobile = '" & toSQLstr(Left(row1("mobil") & "", 50)) & "', " _
                            & "str_invoice_fax = '" & toSQLstr(Left(row1("fax") & "", 50)) & "', " _
                            & "str_invoice_email = '" & toSQLstr(Left(row1("email") & "", 80)) & "', " _
                            & "int_buildservice = '0', str_discount_agreement = '', str_paycond = '" & toSQLstr(Left(row1("bvkod") & "", 50)) & "' " _
                            & "where str_no = '" & toSQLstr(Left(row1("knr") & "", 50)) & "' " _
                            & "and int_company = " & rs1("int_company")

                            ' Matched on customer number knr and company; in resync this step is
                            ' skipped and the insert always runs.
                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If


                        ' The insert writes the full column set, including the same fixed 0 and
                        ' empty discount values as the update.
                        If updatedRows = 0 Then
                            sqlString = "insert into imported_customer (int_company, str_no, str_corporateno, str_assigner, str_invoice_name, str_invoice_address1, str_invoice_address2, " _
                            & "str_invoice_postcode, str_invoice_city, str_invoice_phone, str_pricelist, str_invoice_mobile, str_invoice_fax, " _
                            & "str_invoice_email, int_buildservice, str_discount_agreement, str_paycond ) values (" & rs1("int_company") & ", " _
                            & "'" & toSQLstr(Left(row1("knr") & "", 50)) & "', " _
                            & "'" & toSQLstr(Left(row1("orgnr") & "", 15)) & "', " _
                            & "'" & toSQLstr(Left(row1("knamn") & "", 50)) & "', " _
                            & "'" & toSQLstr(Left(row1("ref1") & "", 100)) & "', " _
                            & "'" & toSQLstr(Left(row1("kadr1") & "", 50)) & "', " _
                            & "'" & toSQLstr(Left(row1("kadr2") & "", 50)) & "', " _
                            & "'" & toSQLstr(Left(zipcodeMatch, 20)) & "', " _
                            & "'" & toSQLstr(Left(city, 50)) & "', " _
                            & "'" & toSQLstr(Left(row1("tel") & "", 50)) & "', " _
                            & "'" & toSQLstr(Left(customerid, 50)) & "', " _
                            & "'" & toSQLstr(Left(row1("mobil") & "", 50)) & "', " _
                            & "'" & toSQLstr(Left(row1("fax") & "", 50)) & "', " _
                            & "'" & toSQLstr(Left(row1("email") & "", 80)) & "', " _
                            & "'0', " _
                            & "'', " _
                            & "'" & toSQLstr(Left(row1("bvkod") & "", 50)) & "'" _
                            & ")"

                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If

                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantCustomer: updatedRows = " & updatedRows & " on " & sqlString)
                        End If

                        z = z + 1

                        ' As in the other cases, time_sync is written through conn3 after each
                        ' customer.
                        Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmd4.ExecuteNonQuery()

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantCustomer: " & ex.Message.ToString)

                End Try

                '****************************************************GET INVOICES************************************************************************************
            Case 226

                ' Imports customer invoices into imported_invoice with one row per invoice and
                ' project. Amounts come from the invoice's rtr rows grouped by project.
                Try

                    ' Like the readback case, this case uses str_parameter3 to str_parameter6 for
                    ' the connection settings.
                    Dim briljantsSyncEndpoint As String = rs1("str_parameter3")
                    Dim briljantsSyncUsername As String = rs1("str_parameter4")
                    Dim briljantsSyncPassword As String = rs1("str_parameter5")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter6"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_invoice where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    ' Invoices are joined to their customers with a left join, so customername can
                    ' be DBNull when no rku row matches. invsum and invincmoms both carry rkf.bel,
                    ' and invxmoms is bel minus moms.
                    Dim invdt As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select rkf.fnr as documentno, rkf.dat as invdate, rkf.knr as customerid, rku.knamn as customername, rkf.moms as invmoms, rkf.bel as invsum, rkf.bel as invincmoms, rkf.bel - rkf.moms as invxmoms, rkf.rest as invrest, rkf.hdat as timepaid from rkf left join rku on rkf.knr = rku.knr")
                    Dim d As Integer = 0

                    For Each row As DataRow In invdt.Rows

                        ' toSQLint normalises the document number before it is used both as a
                        ' filter in rtr and pfa and as the stored key.
                        Dim invoiceno As String = toSQLint(row("documentno")).ToString
                        Dim invdate As String = toSQLstr(row("invdate"))
                        Dim customerid2 As String = toSQLstr(row("customerid"))
                        Dim customername As String = toSQLstr(row("customername"))
                        Dim invxmoms As Decimal = row("invxmoms")
                        Dim rest As Decimal = row("invrest")
                        Dim sum As Decimal = row("invincmoms")

                        ' The type comes from the whole invoice's amount excluding VAT: zero or
                        ' positive gives "F", negative gives "K". It is decided before the
                        ' per-project loop below overwrites invxmoms.
                        Dim invoicetype As String = If(invxmoms >= 0, "F", "K")

                        Dim canceled As Integer = 0
                        ' invdate must hold at least eight characters in yyyyMMdd order and
                        ' becomes yyyy-MM-dd. A shorter value throws ArgumentOutOfRangeException,
                        ' which ends the whole case through the outer Catch.
                        invdate = invdate.Substring(0, 4) & "-" & invdate.Substring(4, 2) & "-" & invdate.Substring(6, 2)

                        ' Rows of voucher type 32 whose ver equals the invoice number are this
                        ' invoice's postings.
                        Dim invRowSqlString As String = "select * from rtr where vtyp = 32 and ver = " & invoiceno
                        Dim invRowDT As DataTable = GetBriljantDataAndClose(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword, "dr", briljantsSyncSeatId, invRowSqlString)
                        ' Key is the project code; the inner dictionary holds running totals under
                        ' "sum" (from bel) and "vat" (from vbel).
                        Dim invRows As New Dictionary(Of String, Dictionary(Of String, Double))

                        For Each rowInvRow As Datarow In invRowDT.Rows

                            Dim project As String = toSQLstr(rowInvRow("proj"))
                            ' Postings without a project ("0" or empty) are not imported. An
                            ' invoice whose rows all lack a project writes nothing to
                            ' imported_invoice.
                            If project = "0" Or project = "" Then Continue For
                            Dim row_sum As Object = rowInvRow("bel")
                            Dim row_vat As Object = rowInvRow("vbel")

                            If Not invRows.ContainsKey(project) Then
                                ' The first posting of a project starts its totals. The invariant
                                ' culture makes string amounts parse with a dot as decimal
                                ' separator whatever the server's locale.
                                invRows.Add(project, New Dictionary(Of String, Double) From {{"sum", Convert.ToDouble(row_sum, System.Globalization.CultureInfo.InvariantCulture)}, {"vat", Convert.ToDouble(row_vat, System.Globalization.CultureInfo.InvariantCulture)}})
                            Else
                                ' Later postings add to the totals. For project P with rows (bel
                                ' 100, vbel 25) and (bel 50, vbel 12.5) the totals are sum 150 and
                                ' vat 37.5.
                                Try
                                    invRows(project)("sum") += Convert.ToDouble(row_sum, System.Globalization.CultureInfo.InvariantCulture)
                                    invRows(project)("vat") += Convert.ToDouble(row_vat, System.Globalization.CultureInfo.InvariantCulture)
                                Catch ex As Exception
                                    ' The conversion error is wrapped, and the outer Catch logs
                                    ' only the outer message, so the log shows "Summation error"
                                    ' and the invoice loop stops at this invoice.
                                    Throw New Exception("Summation error", ex)
                                End Try
                            End If

                        Next

                        ' The dp database is asked for the project invoice rows with this number.
                        ' One knamn containing "makulerad" in any letter case marks the invoice as
                        ' canceled.
                        Dim getProjSqlString As String = "select knamn from pfa where fnr = " & invoiceno
                        Dim getProjDt As DataTable = GetBriljantDataAndClose(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword, "dp", briljantsSyncSeatId, getProjSqlString)
                        For Each row_getProj As Datarow In getProjDt.Rows
                            If row_getProj("knamn").ToLower.Contains("makulerad") Then
                                canceled = 1
                                Exit For
                            End If
                        Next

                        For Each rowInvRow In invRows

                            Dim project As String = rowInvRow.Key
                            ' The per-project amount excluding VAT is the summed bel minus the
                            ' summed vbel. With the totals above that is 150 − 37.5 = 112.5.
                            invxmoms = rowInvRow.Value("sum") - rowInvRow.Value("vat")
                            ' A canceled invoice keeps its total in dec_invoice_total but gets 0
                            ' in dec_sum for each project.
                            If canceled = 1 Then invxmoms = 0

                            Dim updatedRows As Integer = 0

                            Dim sqlString As String = ""

                            If int_status <> 2 Then

                                ' Amounts are stored without sign through Math.Abs; the sign
                                ' survives only in str_invoicetype. dec_invoice_total holds the
                                ' whole invoice's bel, so each project row of the same invoice
                                ' repeats it.
                                sqlString = "update imported_invoice set " _
                                & "time_invoicedate = '" & toSQLstr(Left(invdate, 20)) & "', " _
                                & "str_customername = '" & toSQLstr(Left(customername, 50)) & "', " _
                                & "str_invoicetype = '" & toSQLstr(Left(invoicetype, 10)) & "', " _
                                & "dec_sum = '" & toSQLdec(Math.Abs(invxmoms)) & "', " _
                                & "int_canceled = '" & toSQLint(canceled) & "', " _
                                & "dec_invoice_total = '" & toSQLdec(Math.Abs(sum)) & "' " _
                                & "where int_documentno = '" & toSQLstr(invoiceno) & "' " _
                                & "and int_company = " & rs1("int_company") & " " _
                                & "and int_project0 = " & toSQLint(getProjectSegments(project, 0)) & " " _
                                & "and int_project1 = " & toSQLint(getProjectSegments(project, 1)) & " " _
                                & "and int_project2 = " & toSQLint(getProjectSegments(project, 2))

                                updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                            End If


                            If updatedRows = 0 Then

                                ' The insert also stores the full project code in str_project,
                                ' which the update leaves as it is.
                                sqlString = "insert into imported_invoice (int_documentno, int_company, time_invoicedate, str_customername, str_invoicetype, " _
                                & "dec_sum, dec_invoice_total, int_canceled, int_project0, int_project1, int_project2, str_project) values ('" & toSQLstr(invoiceno) & "', " _
                                & "" & rs1("int_company") & ", " _
                                & "'" & toSQLstr(Left(invdate, 20)) & "', " _
                                & "'" & toSQLstr(Left(customername, 50)) & "', " _
                                & "'" & toSQLstr(Left(invoicetype, 10)) & "', " _
                                & "'" & toSQLdec(Math.Abs(invxmoms)) & "', " _
                                & "'" & toSQLdec(Math.Abs(sum)) & "', " _
                                & "'" & toSQLint(canceled) & "', " _
                                & "" & toSQLint(getProjectSegments(project, 0)) & ", " _
                                & "" & toSQLint(getProjectSegments(project, 1)) & ", " _
                                & "" & toSQLint(getProjectSegments(project, 2)) & ", " _
                                & "'" & toSQLstr(project) & "'" _
                                & ")"

                                updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                            End If

                            If (updatedRows > 1) Then
                                log("WARNING! externalSyncImportBriljantInvoice: updatedRows = " & updatedRows & " on " & sqlString)
                            End If

                        Next

                        z = z + 1

                        ' time_sync moves forward once per invoice, after all its project rows.
                        Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmd4.ExecuteNonQuery()

                        d = d + 1

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantInvoice: " & ex.Message.ToString)

                End Try


            ' Imports fully paid customer invoices into imported_invoice_payment, keyed by company
            ' and document number.
            Case 240

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_invoice_payment where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    ' The source query keeps only invoices with rest = 0, so the rest check below
                    ' always passes for these rows.
                    Dim invdt As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select rkf.fnr as documentno, rkf.dat as invdate, rkf.knr as customerid, rku.knamn as customername, rkf.moms as invmoms, rkf.bel as invsum, rkf.bel - rkf.moms as invxmoms, rkf.rest as invrest, rkf.hdat as timepaid from rkf left join rku on rkf.knr = rku.knr where rkf.rest = 0")

                    For Each row As DataRow In invdt.Rows

                        Dim invoiceno As String = toSQLint(row("documentno")).ToString
                        ' The stored payment amount is the invoice amount excluding VAT, bel minus
                        ' moms.
                        Dim invxmoms As Decimal = row("invxmoms")
                        Dim timepaid As String = toSQLstr(row("timepaid"))
                        Dim rest As Decimal = row("invrest")

                        ' hdat must have at least eight characters. A DBNull or shorter value
                        ' throws here and ends the whole case, unlike the supplier payment case,
                        ' which reformats only eight-character values.
                        timepaid = timepaid.Substring(0, 4) & "-" & timepaid.Substring(4, 2) & "-" & timepaid.Substring(6, 2)

                        If rest = 0 Then

                            Dim updatedRows2 As Integer = 0
                            If int_status <> 2 Then

                                ' This case uses parameters for all values. The document number
                                ' and date go in as strings and the amount as a Decimal.
                                Dim sqlStringUpdate As String = "update imported_invoice_payment set dec_sum = @dec_sum, time_payment_date = @time_payment_date where int_company = @int_company and int_documentno = @int_documentno"
                                Dim cmdUpdate As New SqlCommand(sqlStringUpdate, conn2)
                                cmdUpdate.Parameters.AddWithValue("@int_company", rs1("int_company"))
                                cmdUpdate.Parameters.AddWithValue("@dec_sum", invxmoms)
                                cmdUpdate.Parameters.AddWithValue("@int_documentno", invoiceno)
                                cmdUpdate.Parameters.AddWithValue("@time_payment_date", timepaid)
                                updatedRows2 = cmdUpdate.ExecuteNonQuery()

                            End If

                            If updatedRows2 = 0 Then

                                ' Inserted only when the update found no row, or always during
                                ' resync because the update is skipped.
                                Dim sqlStringUpdate As String = "insert into imported_invoice_payment (int_company, dec_sum, int_documentno, time_payment_date) values (@int_company, @dec_sum, @int_documentno, @time_payment_date)"
                                Dim cmdUpdate As New SqlCommand(sqlStringUpdate, conn2)
                                cmdUpdate.Parameters.AddWithValue("@int_company", rs1("int_company"))
                                cmdUpdate.Parameters.AddWithValue("@dec_sum", invxmoms)
                                cmdUpdate.Parameters.AddWithValue("@int_documentno", invoiceno)
                                cmdUpdate.Parameters.AddWithValue("@time_payment_date", timepaid)
                                updatedRows2 = cmdUpdate.ExecuteNonQuery()

                            End If

                            z = z + 1

                            Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                            cmd4.ExecuteNonQuery()

                        End If

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantInvoicePayment: " & ex.Message.ToString)

                End Try

            ' Imports prices into imported_price. First every article gets its pris1 in every
            ' known price list, then the specific prices in fpl overwrite matching entries.
            Case 227

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_price where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    'Extract pricelist id from fpl pricestring
                    Dim pricesSqlString = "select distinct plnr from fpl"
                    Dim pricesDt As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("df", briljantsSyncSeatId, pricesSqlString)
                    Dim allPriceLists = New List(Of String) From {"1"}

                    For Each priceRow In pricesDt.Rows
                        allPriceLists.Add(priceRow("plnr"))
                    Next

                    Dim artSqlString As String = "select * from far"
                    Dim artDt As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("df", briljantsSyncSeatId, artSqlString)

                    For Each row As DataRow In artDt.Rows

                        ' anr is converted to Integer, so "000123" becomes 123 and leading zeros
                        ' vanish from the stored key. A non-numeric anr throws and ends the whole
                        ' case.
                        Dim articleno As Integer = row("anr")
                        Dim articlename As String = row("namn")

                        ' The same base price pris1 is written under each price list. With 3 lists
                        ' and 100 articles that is 300 upserts.
                        For Each pricelistno As String In allPriceLists

                            Dim updatedRows As Integer = 0

                            Dim sqlString As String = ""

                            If int_status <> 2 Then

                                ' The price list goes in as a parameter and the rest as literal
                                ' text. Update and insert build the same key from article number
                                ' and company.
                                sqlString = "update imported_price set dec_price = '" & toSQLdec(row("pris1")) & "' " _
                                & "where str_pricelist = @str_pricelist " _
                                & "and str_no = '" & toSQLstr(Left(articleno, 50)) & "' " _
                                & "and int_company = " & rs1("int_company")

                                Dim cmdPriceUpdate As New SqlCommand(sqlString, conn2)
                                cmdPriceUpdate.Parameters.AddWithValue("@str_pricelist", pricelistno)
                                updatedRows = cmdPriceUpdate.ExecuteNonQuery()

                            End If

                            If updatedRows = 0 Then

                                sqlString = "insert into imported_price (str_pricelist, str_no, dec_price, int_company) values (@str_pricelist, " _
                                    & "'" & toSQLstr(Left(articleno, 50)) & "', " _
                                    & "'" & toSQLdec(row("pris1")) & "', " _
                                    & rs1("int_company") & ")"

                                Dim cmdPriceInsert As New SqlCommand(sqlString, conn2)
                                cmdPriceInsert.Parameters.AddWithValue("@str_pricelist", pricelistno)
                                updatedRows = cmdPriceInsert.ExecuteNonQuery()

                            End If


                            If (updatedRows > 1) Then
                                log("WARNING! externalSyncImportBriljantPrice: updatedRows = " & updatedRows & " on " & sqlString)
                            End If

                        Next

                    Next

                    Dim articleSqlString As String = "select * from fpl"
                    ' The second pass reads fpl, the per-list prices, and only updates. An article
                    ' and price list pair with no row from the first pass is not inserted here.
                    Dim articleDt As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("df", briljantsSyncSeatId, articleSqlString)

                    For Each row As DataRow In articleDt.Rows

                        Dim updatedRows As Integer = 0
                        Dim sqlString As Object

                        Try

                            ' Errors here are caught per row, so one bad fpl row is logged with
                            ' its stack trace and the loop goes on.
                            Dim articleno As Integer = row("anr")
                            Dim pricelistno As Integer = row("plnr")
                            ' When the raw pris text contains a minus sign, a "-" is written in
                            ' front of the value toSQLdec returns. The key again uses the Integer
                            ' forms of anr and plnr.
                            sqlString = "update imported_price set dec_price = " & IIf(InStr(row("pris"), "-") > 0, "-", "") & toSQLdec(row("pris")) & " where str_pricelist = '" & pricelistno & "' and str_no = '" & articleno & "' and int_company = " & rs1("int_company")

                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        Catch ex As Exception
                            log("ERROR externalSyncImportBriljantPrice: " & ex.Message.ToString & " " & ex.StackTrace)
                        End Try

                        ' If the update itself threw, sqlString keeps the text built for this row,
                        ' and updatedRows stays 0, so no warning appears.
                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantPrice: updatedRows = " & updatedRows & " on " & sqlString)
                        End If
                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantPrice: " & ex.Message.ToString)

                End Try

            ' Imports price list names from rna rows with kod = 66 into imported_pricelist, keyed
            ' by the list id as text.
            Case 228

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_pricelist where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select * from rna where kod = 66")

                    Dim sqlString As String = ""

                    For Each row1 In dt1.Rows

                        Dim pricelistno As Object = row1("id")
                        Dim pricelistname = row1("namn")

                        Dim updatedRows As Integer = 0

                        If int_status <> 2 Then

                            sqlString = "update imported_pricelist set str_name = @str_name " _
                     & "where str_no = @str_no " _
                     & "and int_company = " & rs1("int_company")

                            Dim cmdPricelistUpdate As New SqlCommand(sqlString, conn2)
                            ' The stored name joins id and name. A list with id 2 and name Retail
                            ' is stored as "2 - Retail". Convert.ToString turns DBNull into an
                            ' empty string.
                            cmdPricelistUpdate.Parameters.AddWithValue("@str_name", Convert.ToString(pricelistno) & " - " & Convert.ToString(pricelistname))
                            cmdPricelistUpdate.Parameters.AddWithValue("@str_no", Convert.ToString(pricelistno))
                            ' Update and insert both bind str_no and str_name as parameters. Only
                            ' the company id is concatenated.
                            updatedRows = cmdPricelistUpdate.ExecuteNonQuery()

                        End If

                        If updatedRows = 0 Then

                            sqlString = "insert into imported_pricelist (str_no, str_name, int_company) values (@str_no, " _
                                & "@str_name, " _
                                & rs1("int_company") & ")"
                            Dim cmdPricelistInsert As New SqlCommand(sqlString, conn2)
                            cmdPricelistInsert.Parameters.AddWithValue("@str_no", Convert.ToString(pricelistno))
                            cmdPricelistInsert.Parameters.AddWithValue("@str_name", Convert.ToString(pricelistno) & " - " & Convert.ToString(pricelistname))
                            updatedRows = cmdPricelistInsert.ExecuteNonQuery()

                        End If


                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantPricelist: updatedRows = " & updatedRows & " on " & sqlString)
                        End If

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantPricelist: " & ex.Message.ToString)

                End Try

                '****************************************************GET SUPPLIERINVOICES************************************************************************************
            Case 229

                ' Imports supplier invoices that have a project into imported_supplierinvoice, one
                ' row per invoice, keyed by document number, company and project segments.
                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_supplierinvoice where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    ' The left join on supplier number leaves the supplier columns DBNull when no
                    ' rle row matches. This is why namn is checked with IsDBNull below.
                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select * from rlf left join rle on rlf.lnr = rle.lnr")

                    For Each row1 As DataRow In dt1.Rows

                        Dim supplierinvoiceno As String = row1("fnr")
                        Dim supplierinvoicedate As String = row1("dat")
                        Dim suppliername As String = If(IsDBNull(row1("namn")), "", row1("namn"))
                        Dim sum As Decimal = row1("bel")
                        Dim vat As Decimal = row1("moms")
                        Dim rest As Decimal = row1("rest")
                        ' A negative amount gives "K", zero or positive gives "F". For bel −125
                        ' and moms −25 the type is "K", sum becomes −100 and total −125. Math.Abs
                        ' stores 100 and 125.
                        Dim supplierinvoicetype As String = If(sum < 0, "K", "F")
                        ' The column is read by the name "rlf.ref" as it comes back from the
                        ' joined query. If the result names it otherwise, this lookup throws and
                        ' ends the case.
                        Dim supplierinvoicenoExt As String = row1("rlf.ref")

                        Dim projectString As String = ""

                        Dim invoicetotal As Decimal = sum
                        sum = sum - vat

                        ' Only an eight-character date is reformatted to yyyy-MM-dd. Any other
                        ' length is stored as it came.
                        If supplierinvoicedate.Length = 8 Then
                            supplierinvoicedate = supplierinvoicedate.Substring(0, 4) & "-" & supplierinvoicedate.Substring(4, 2) & "-" & supplierinvoicedate.Substring(6, 2)
                        End If

                        Dim suppInvRowSqlString As String = "select * from rtr where vtyp = 33 and ver = " & supplierinvoiceno
                        Dim suppInvRowDt As DataTable = GetBriljantDataAndClose(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword, "dr", briljantsSyncSeatId, suppInvRowSqlString)
                        ' The project is taken from the type 33 postings of this invoice. When
                        ' several carry a project, the last one in result order wins.
                        For Each rowSuppInvRow In suppInvRowDt.Rows
                            If rowSuppInvRow("proj") <> "" And rowSuppInvRow("proj") <> "0" Then
                                projectString = rowSuppInvRow("proj")
                            End If
                        Next
                        ' Invoices without any project are skipped entirely, including the
                        ' time_sync update for them.
                        If projectString.Trim = "" Or projectString.Trim = "0" Then Continue For

                        Dim updatedRows2 As Integer = 0

                        Dim sqlString As String = ""

                        If int_status <> 2 Then

                            ' As with customer invoices, amounts are stored without sign and the
                            ' type column keeps the direction.
                            sqlString = "update imported_supplierinvoice set time_supplierinvoicedate = '" & toSQLstr(Left(supplierinvoicedate, 20)) & "', " _
                             & "str_suppliername = '" & toSQLstr(Left(suppliername, 50)) & "', " _
                             & "str_supplierinvoicetype = '" & toSQLstr(Left(supplierinvoicetype, 10)) & "', " _
                             & "dec_sum = '" & toSQLdec(Math.Abs(sum)) & "', " _
                             & "str_supplierinvoiceno = '" & toSQLstr(Left(supplierinvoicenoExt, 50)) & "', " _
                             & "dec_invoice_total = '" & toSQLdec(Math.Abs(invoicetotal)) & "' " _
                             & "where int_documentno = '" & toSQLstr(Left(supplierinvoiceno, 50)) & "' " _
                             & "and int_company = " & rs1("int_company") & " " _
                             & "and int_project0 = " & toSQLint(getProjectSegments(projectString, 0)) & " " _
                             & "and int_project1 = " & toSQLint(getProjectSegments(projectString, 1)) & " " _
                             & "and int_project2 = " & toSQLint(getProjectSegments(projectString, 2))

                            updatedRows2 = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If

                        If updatedRows2 = 0 Then

                            ' The insert also records the full project string in str_project; the
                            ' update leaves it unchanged.
                            sqlString = "insert into imported_supplierinvoice (int_project0, int_project1, int_project2, str_project, " _
                            & "int_documentno, int_company, time_supplierinvoicedate, str_suppliername, str_supplierinvoicetype, dec_sum, " _
                            & "dec_invoice_total, str_supplierinvoiceno) values (" & toSQLint(getProjectSegments(projectString, 0)) & ", " & toSQLint(getProjectSegments(projectString, 1)) & ", " & toSQLint(getProjectSegments(projectString, 2)) & ", " _
                            & "'" & toSQLstr(projectString) & "', " _
                            & "'" & toSQLstr(Left(supplierinvoiceno, 50)) & "', " _
                            & "" & rs1("int_company") & ", " _
                            & "'" & toSQLstr(Left(supplierinvoicedate, 20)) & "', " _
                            & "'" & toSQLstr(Left(suppliername, 50)) & "', " _
                            & "'" & toSQLstr(Left(supplierinvoicetype, 10)) & "', " _
                            & "'" & toSQLdec(Math.Abs(sum)) & "', " _
                            & "'" & toSQLdec(Math.Abs(invoicetotal)) & "', " _
                            & "'" & toSQLstr(Left(supplierinvoicenoExt, 50)) & "'" _
                            & ")"

                            updatedRows2 = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If

                        If (updatedRows2 > 1) Then
                            log("WARNING! externalSyncImportBriljantSupplierinvoice: updatedRows = " & updatedRows2 & " on " & sqlString)
                        End If

                        z = z + 1

                        Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmd4.ExecuteNonQuery()

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantSupplierinvoice: " & ex.Message.ToString)

                End Try

            ' Imports payments of fully paid supplier invoices (rest = 0) into
            ' imported_supplierinvoice_payment, keyed by company and document number.
            Case 241

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_supplierinvoice_payment where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    ' Unlike the customer payment case, all supplier invoices are fetched and the
                    ' rest check below does the filtering.
                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select * from rlf left join rle on rlf.lnr = rle.lnr")

                    For Each row1 As DataRow In dt1.Rows

                        Dim supplierinvoiceno As String = row1("fnr")
                        ' The stored amount is bel as it stands, with VAT and with its sign. The
                        ' customer payment case stores the amount excluding VAT.
                        Dim sum As Decimal = row1("bel")
                        Dim rest As Decimal = row1("rest")
                        Dim timepaid As String = toSQLstr(row1("hdat"))

                        ' hdat is reformatted only when it has exactly eight characters. Other
                        ' lengths, including an empty value, are stored unchanged.
                        If timepaid.Length = 8 Then
                            timepaid = timepaid.Substring(0, 4) & "-" & timepaid.Substring(4, 2) & "-" & timepaid.Substring(6, 2)
                        End If

                        If rest = 0 Then

                            Dim updatedRows2 As Integer = 0

                            If int_status <> 2 Then

                                Dim sqlStringUpdate As String = "update imported_supplierinvoice_payment set dec_sum = @dec_sum, time_payment_date = @time_payment_date where int_company = @int_company and int_documentno = @int_documentno"
                                Dim cmdUpdate As New SqlCommand(sqlStringUpdate, conn2)
                                cmdUpdate.Parameters.AddWithValue("@int_company", rs1("int_company"))
                                cmdUpdate.Parameters.AddWithValue("@dec_sum", sum)
                                cmdUpdate.Parameters.AddWithValue("@int_documentno", supplierinvoiceno)
                                cmdUpdate.Parameters.AddWithValue("@time_payment_date", timepaid)
                                updatedRows2 = cmdUpdate.ExecuteNonQuery()

                            End If

                            If updatedRows2 = 0 Then

                                Dim sqlStringUpdate As String = "insert into imported_supplierinvoice_payment (int_company, dec_sum, int_documentno, time_payment_date) values (@int_company, @dec_sum, @int_documentno, @time_payment_date)"
                                Dim cmdUpdate As New SqlCommand(sqlStringUpdate, conn2)
                                cmdUpdate.Parameters.AddWithValue("@int_company", rs1("int_company"))
                                cmdUpdate.Parameters.AddWithValue("@dec_sum", sum)
                                cmdUpdate.Parameters.AddWithValue("@int_documentno", supplierinvoiceno)
                                cmdUpdate.Parameters.AddWithValue("@time_payment_date", timepaid)
                                updatedRows2 = cmdUpdate.ExecuteNonQuery()

                            End If

                            ' time_sync is refreshed only for paid invoices, since the whole write
                            ' is inside the rest = 0 branch.
                            Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                            cmd4.ExecuteNonQuery()

                            z = z + 1

                        End If

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantSupplierinvoicePayment: " & ex.Message.ToString)

                End Try

            ' Imports posting rows that carry a project into imported_voucher. There are three
            ' groups: plain vouchers, supplier invoice postings and customer invoice postings.
            ' Each is read from a given date onward.
            Case 230

                Try

                    ' Connection settings use str_parameter3 to str_parameter6; str_parameter2
                    ' holds the accounts to leave out.
                    Dim briljantsSyncEndpoint As String = rs1("str_parameter3")
                    Dim briljantsSyncUsername As String = rs1("str_parameter4")
                    Dim briljantsSyncPassword As String = rs1("str_parameter5")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter6"))

                    ' str_parameter2 is a comma-separated list of four-character account numbers.
                    ' "2640,2641" skips postings whose account starts with those digits. Split on
                    ' an empty value yields one empty entry.
                    Dim leaveOutAccounts() As String = Split(rs1("str_parameter2"), ",")

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_voucher where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    Dim pacs As New Dictionary(Of String, String)
                    Dim cutofftime As String

                    ' The start is 1 January of MelroroCommon.system_first_year in yyyyMMdd form,
                    ' the earliest date the import may ever read from.
                    Dim starttime As String = String.Concat(MelroroCommon.system_first_year, "0101")
                    If int_status = 2 Then
                        ' A resync reads everything from the system start year, because the table
                        ' was just emptied.
                        cutofftime = starttime
                    Else
                        'om inte alla år skall uppdateras varje gång så kollas det i cutofftime (året bakåt) att inte det är äldre än start_time (systemstartåret)
                        'Men det är ju ett väldigt lågt värde i så fall, i många fall i onödan.
                        'Har man möjlighet att ifrågasätta materialkostnader tex månadsvis så kan cutofftime flyttas fram.
                        'Man kanske måste räkna upp bokföringen från början men kan sluta läsas av tidigare, varför denna variabel behövs.
                        Dim tempcutofftime As Date = DateTime.Now
                        ' A normal run reads one year back from now. Both values are eight-digit
                        ' yyyyMMdd strings, so the string comparison below orders them like dates.
                        tempcutofftime = tempcutofftime.AddYears(-1)
                        cutofftime = tempcutofftime.ToString("yyyyMMdd")
                        'Undvik en cutoff som är äldre än systemstartåret.
                        If cutofftime < starttime Then cutofftime = starttime
                    End If

                    '' Default object
                    pacs.Add("", "select trdat, text, rtr.bel as bel, rtr.kto as konto, proj, ver, rtr.lnr as lnr, null as invnr from rtr where not exists (select top 1 * from rlf where rlf.fnr = rtr.ver) and not exists (select top 1 * from rkf where rkf.fnr = rtr.ver) and rtr.vtyp not in (32,33,41) and proj <> '0' and proj <> '' and rtr.trdat > " & cutofftime)

                    '' Supplier invoice rows object
                    pacs.Add("L", "select trdat, text, rtr.bel as bel, rtr.kto as konto, proj, ver, rtr.lnr as lnr, rlf.fnr as invnr from rtr, rlf where rtr.vtyp = 33 and rlf.fnr = rtr.ver and proj <> '0' and proj <> '' and rtr.trdat > " & cutofftime & " order by rlf.fnr asc, ver desc")

                    '' Customer object
                    pacs.Add("F", "select trdat, text, rtr.bel as bel, rtr.kto as konto, proj, ver, rtr.lnr as lnr, rkf.fnr as invnr from rtr, rkf where rtr.vtyp = 32 and  rkf.fnr = rtr.ver and proj <> '0' and proj <> '' and rtr.trdat > " & cutofftime & " order by rkf.fnr asc, ver desc")

                    ' The three queries run in the order they were added. Each runs on the dr
                    ' database with its own client.
                    For Each pac As KeyValuePair(Of String, String) In pacs

                        Dim sqlString = pac.Value
                        Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, sqlString)

                        Dim invType As String = Nothing

                        For Each inRow In dt1.Rows

                            ' Only the first four characters of the account are used, both for the
                            ' leave-out check and as the stored account number.
                            Dim kto As String = Left(inRow("konto").ToString, 4)

                            Dim company As String = rs1("int_company")

                            Dim date2 As String = inRow("trdat")
                            Dim text As String = inRow("text")
                            Dim summ As String = inRow("bel")
                            Dim project As String = inRow("proj")
                            Dim proj0 As String = getProjectSegments(project, 0)
                            Dim proj1 As String = getProjectSegments(project, 1)
                            Dim proj2 As String = getProjectSegments(project, 2)
                            Dim ver As String = inRow("ver")
                            Dim lnr As String = inRow("lnr")
                            Dim invoiceno As String

                            ' For plain vouchers the literal text "null" marks a missing document
                            ' number. For invoice postings ver serves as the document number.
                            If pac.Key = "" Then
                                invoiceno = "null"
                            Else
                                invoiceno = inRow("ver")
                            End If

                            ' str_type is "" when the query returned no invoice number and the
                            ' group key ("L" or "F") otherwise. For the "" group both give "".
                            If IsDBNull(inRow("invnr")) Then
                                invType = ""
                            Else
                                invType = pac.Key
                            End If

                            ' Skipped postings do not refresh time_sync.
                            If leaveOutAccounts.Contains(kto) Then Continue For

                            ' trdat must have at least eight characters; a shorter value throws
                            ' and stops the whole case.
                            date2 = date2.Substring(0, 4) & "-" & date2.Substring(4, 2) & "-" & date2.Substring(6, 2)

                            Dim updatedRows2 As Integer = 0

                            Dim sqlString2 As String = ""

                            If int_status <> 2 Then

                                ' SQL never finds NULL with "=", so the key for a plain voucher
                                ' uses "int_documentno is null". Invoice postings compare with "=
                                ' @int_documentno".
                                Dim verAndType = "="
                                If invoiceno = "null" Then verAndType = "is"

                                ' The row key is document number, type, company, row number lnr
                                ' and verification ver. Every other column, including the project
                                ' fields, is rewritten on a match.
                                sqlString2 = "update imported_voucher set time_date = '" & toSQLstr(Left(date2, 50)) & "', " _
                                & "str_info = '" & toSQLstr(Left(text, 500)) & "', " _
                                & "dec_sum = '" & toSQLdec(summ) & "', " _
                                & "str_account_number = @str_account_number, " _
                                & "int_project0 = '" & toSQLint(proj0) & "', " _
                                & "int_project1 = '" & toSQLint(proj1) & "', " _
                                & "int_project2 = '" & toSQLint(proj2) & "', " _
                                & "str_project = '" & toSQLstr(getProjectString(proj0, proj1, proj2)) & "', " _
                                & "str_yearid = '" & "" & "', " _
                                & "int_deleted = '" & "0" & "' " _
                                & "where int_documentno " & verAndType & " " & If(invoiceno = "null", "null", "@int_documentno") & " " _
                                & "and str_type = '" & toSQLstr(Left(invType, 60)) & "' " _
                                & "and int_company = " & company & " " _
                                & "and int_row = @int_row " _
                                & "and int_verification = '" & toSQLdec(ver) & "' "

                                Dim cmdVoucherUpdate As New SqlCommand(sqlString2, conn2)
                                cmdVoucherUpdate.Parameters.AddWithValue("@str_account_number", kto)
                                cmdVoucherUpdate.Parameters.AddWithValue("@int_row", lnr)
                                ' The parameter is added only when the SQL text refers to it. A
                                ' plain voucher's statement has no @int_documentno to bind.
                                If invoiceno <> "null" Then cmdVoucherUpdate.Parameters.AddWithValue("@int_documentno", invoiceno)
                                updatedRows2 = cmdVoucherUpdate.ExecuteNonQuery()


                            End If

                            If updatedRows2 = 0 Then

                                ' The insert writes a SQL NULL document number for plain vouchers,
                                ' which is what the "is null" key in the update looks for on later
                                ' runs.
                                sqlString2 = "insert into imported_voucher (int_documentno, str_type, int_company, time_date, str_info, " _
                                & "dec_sum, str_account_number, int_project0, int_project1, int_project2, str_project, str_yearid, int_deleted, int_verification, int_row) values (" & If(invoiceno = "null", "null", "@int_documentno") & ", '" & toSQLstr(Left(invType, 60)) & "', " _
                                & "" & company & ", '" & toSQLstr(Left(date2, 50)) & "', '" & toSQLstr(Left(text, 500)) & "', '" & toSQLdec(summ) & "', " _
                                & "@str_account_number, " _
                                & "" & toSQLint(proj0) & ", " _
                                & "" & toSQLint(proj1) & ", " _
                                & "" & toSQLint(proj2) & ", " _
                                & "'" & toSQLstr(getProjectString(proj0, proj1, proj2)) & "', '', " _
                                & "'0', " _
                                & "" & toSQLdec(ver) & ", @int_row)"

                                Dim cmdVoucherInsert As New SqlCommand(sqlString2, conn2)
                                cmdVoucherInsert.Parameters.AddWithValue("@str_account_number", kto)
                                cmdVoucherInsert.Parameters.AddWithValue("@int_row", lnr)
                                If invoiceno <> "null" Then cmdVoucherInsert.Parameters.AddWithValue("@int_documentno", invoiceno)
                                updatedRows2 = cmdVoucherInsert.ExecuteNonQuery()

                            End If

                            If (updatedRows2 > 1) Then
                                log("WARNING! externalSyncImportBriljantVoucher: updatedRows = " & updatedRows2 & " on " & sqlString2)
                            End If

                            z = z + 1

                            ' time_sync is refreshed after every stored posting, across all three
                            ' groups.
                            Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                            cmd4.ExecuteNonQuery()
                        Next
                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantVoucher: " & ex.Message.ToString)

                End Try

                '****************************************Get Melroro Articles******************************************


            Case 231 'Melroro articles for now.

                ' Copies Briljant articles into the main article table rather than an imported_
                ' table. It resolves or creates the unit, picks a category for new articles and
                ' links each article to its Briljant number per company.
                Try

                    ' This case also uses str_parameter3 to str_parameter6 for its connection
                    ' settings.
                    Dim briljantsSyncEndpoint As String = rs1("str_parameter3")
                    Dim briljantsSyncUsername As String = rs1("str_parameter4")
                    Dim briljantsSyncPassword As String = rs1("str_parameter5")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter6"))

                    Dim dt = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("df", briljantsSyncSeatId, "select * from far")

                    ' str_parameter2 is a regular expression tested against each article's fritt3
                    ' column. Only matching articles are copied. An empty pattern matches every
                    ' article.
                    Dim unitColumnName = rs1("str_parameter2")
                    Dim default_acc_group As String = "fritt3"
                    Dim z As Integer = 0

                    For Each row In dt.Rows

                        If Regex.IsMatch(row(default_acc_group), unitColumnName) Then

                            Dim anr As String = row("anr")
                            ' Leading zeros are dropped as in the imported_article case, so the
                            ' numbers of both imports agree.
                            anr = anr.TrimStart("0")

                            Dim articleno As String = anr

                            ' An article whose number equals the config's str_synckey is skipped
                            ' unless this is a resync. Skipped articles still count toward
                            ' time_sync below.
                            If isnull(rs1("str_synckey"), "") <> articleno Or int_status = 2 Then

                                Dim unitno As Integer = 0
                                Dim unitstr = row("enh")
                                ' The unit text enh is looked up among the values of the
                                ' article_unit property to get its number.
                                rs2 = New SqlCommand("select int_no from object_value where int_property = (select id from object_property where str_name = 'article_unit') and str_name = '" & toSQLstr(unitstr) & "'", conn2).ExecuteReader
                                If rs2.Read() Then
                                    unitno = rs2("int_no")
                                    rs2.Close()
                                Else
                                    rs2.Close()
                                    ' An unknown unit is added with int_no set to the current
                                    ' highest number plus 1. If none exist yet, it gets 1. The
                                    ' insert and the max lookup run in one statement.
                                    query = New SqlCommand("insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon) " _
                                              & "values ((select id from object_property where str_name = 'article_unit'), " _
                                              & "(select isnull(max(int_no), 0) + 1 from object_value where int_property = (select id from object_property where str_name = 'article_unit')), " _
                                              & "'" & toSQLstr(unitstr) & "', " _
                                              & "'', " _
                                              & "0, " _
                                              & "'0,1', " _
                                              & "'', " _
                                              & "getdate(), " _
                                              & "''" _
                                              & ")", conn2)
                                    query.ExecuteNonQuery()

                                    'Get the id of the unit
                                    query = New SqlCommand("select int_no from object_value where int_property = (select id from object_property where str_name = 'article_unit') and str_name = '" & toSQLstr(unitstr) & "'", conn2)
                                    rs2 = query.ExecuteReader()
                                    If rs2.Read() Then
                                        unitno = rs2("int_no")
                                    End If
                                    rs2.Close()
                                End If

                                'Insert or update the article

                                Dim updatedRows As Integer = 0
                                Dim return_id As Integer = 0

                                ' The update matches on the article number only, with no company
                                ' filter, and sets name and unit. updatedRows tells whether the
                                ' article already existed.
                                Dim sqlString = "update article set str_name = '" & toSQLstr(Left(row("namn") & "", 50)) & "', int_unit = " & toSQLint(unitno) & " " _
                                                & "where str_no = '" & toSQLstr(Left(Microsoft.VisualBasic.Right(anr, 16), 50)) & "'"

                                updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery

                                ' 1. Check if article exist and fetch id to return_id
                                ' 2. If sql-update didn't hit the existing article then INSERT and fetch the inserted id

                                If updatedRows > 0 Then
                                    ' For an existing article its id is fetched by the same number
                                    ' so the link below can point at it.
                                    rs2 = New SqlCommand("select top 1 id from article with(nolock) where str_no = '" & toSQLstr(Left(Microsoft.VisualBasic.Right(anr, 16), 50)) & "'", conn2).ExecuteReader

                                    If rs2.Read() Then
                                        return_id = rs2("id")
                                    End If
                                    rs2.Close()
                                Else

                                    Dim defaultArticleCategoryLabel As String = "group"
                                    Dim categoryno As Integer = 0
                                    Dim categorystr As String = defaultArticleCategoryLabel

                                    ' Category values whose str_parameter contains "briljant=" are
                                    ' scanned. For "x=1&briljant=group,tools&y=2" the text after
                                    ' "briljant=" is cut at "&" and split on commas to give group
                                    ' and tools. A list containing "group" picks that value's
                                    ' number.
                                    rs2 = New SqlCommand("select int_no, str_parameter from object_value where int_property = (select id from object_property where str_name = 'article_category') and str_parameter like '%briljant=%'", conn2).ExecuteReader

                                    While rs2.Read()
                                        If Split(Split(Split(rs2("str_parameter"), "briljant=")(1), "&")(0), ",").Contains(categorystr) Then
                                            categoryno = rs2("int_no")
                                            Exit While
                                        End If
                                    End While
                                    rs2.Close()

                                    ' Without such a category, meta_setting
                                    ' default_article_category is used. Its text must convert to
                                    ' Integer, and without that setting the category stays 0.
                                    If categoryno = 0 Then
                                        rs2 = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_category'", conn2).ExecuteReader
                                        If rs2.Read() Then categoryno = rs2("str_value")
                                        rs2.Close()
                                    End If

                                    Dim receieved_article_type_from_meta As Integer = 0
                                    ' The article type comes from meta_setting
                                    ' default_article_type, or 0 when the setting is missing.
                                    rs2 = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_type'", conn2).ExecuteReader
                                    If rs2.Read() Then receieved_article_type_from_meta = rs2("str_value")
                                    rs2.Close()

                                    ' New articles start with zero prices and int_producttype 2.
                                    ' The number is stored without the 16-character cut the update
                                    ' uses, so numbers longer than 16 characters differ between
                                    ' the two statements.
                                    sqlString = "insert into article (str_no, str_name, int_unit, dec_pricebuy, dec_price, int_no, int_category, int_producttype, time_created, int_deleted, int_type" _
                                                    & ", int_flags" _
                                                    & ") values ('" & toSQLstr(anr) & "', " _
                                                    & "'" & toSQLstr(row("namn")) & "', " _
                                                    & "" & toSQLint(unitno) & ", " _
                                                    & "0, " _
                                                    & "0, " _
                                                    & "0, " _
                                                    & "" & toSQLint(categoryno) & ", " _
                                                    & 2 & ", " _
                                                    & "getdate(), " _
                                                    & "0, " _
                                                    & "" & toSQLint(receieved_article_type_from_meta) & ", " _
                                                    & "0" _
                                                    & ")"

                                    ' scope_identity() in the same batch returns the id generated
                                    ' by this insert on this connection, not one from another
                                    ' session.
                                    query = New SqlCommand(sqlString & "; select scope_identity()", conn2)
                                    rs2 = query.ExecuteReader

                                    If rs2.Read() Then
                                        return_id = rs2(0)
                                    End If

                                    rs2.Close()
                                End If

                                If (updatedRows > 1) Then
                                    log("WARNING! externalSyncImportBriljantMelroroArticle: updatedRows = " & updatedRows & " on " & sqlString)
                                End If

                                ' The link from the company and Briljant number to the article id
                                ' is inserted only if that exact triple is not there yet, so
                                ' repeated runs add no duplicates.
                                If return_id > 0 Then
                                    rs2 = New SqlCommand("select top 1 id from article_imported_link with(nolock) where int_company = " & rs1("int_company") & " and str_imported_articleno = '" & toSQLstr(anr) & "' and int_article = " & toSQLint(return_id), conn2).ExecuteReader

                                    Dim linkExists As Boolean = rs2.Read()
                                    rs2.Close()
                                    If Not linkExists Then
                                        Dim cmdLink As New SqlCommand("insert into article_imported_link (int_company, str_imported_articleno, int_article) values (" & rs1("int_company") & ", " _
                                                       & "'" & toSQLstr(anr) & "', " & toSQLint(return_id) & ")", conn2)
                                        cmdLink.ExecuteNonQuery()
                                    End If
                                End If
                            End If

                            z = z + 1

                            Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                            cmd4.ExecuteNonQuery()
                        End If
                    Next

                Catch ex As Exception
                    log("ERROR externalSyncImportBriljantMelroroArticle: " & ex.Message.ToString)
                End Try

            ' No import runs for this type; in resync the company's deletable imported_contact
            ' rows are only removed.
            Case 232

                If int_status = 2 Then
                    Dim cmdDelete As New SqlCommand("delete from imported_contact where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                    cmdDelete.ExecuteNonQuery()
                End If

            Case 233

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_supplier where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    ' Suppliers come from rle in the dr database, one upsert per supplier number
                    ' lnr.
                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select * from rle")

                    For Each row1 In dt1.Rows

                        Dim updatedRows As Integer = 0

                        ' The text in column bv, cut to 50 characters, becomes the payment terms
                        ' code written to str_code_of_terms_of_payment.
                        Dim suppliername As String = Left(Convert.ToString(row1("bv")), 50)
                        ' supplierno stays empty, so str_organisation_number is always written as
                        ' an empty string.
                        Dim supplierno As String = ""

                        Dim paymentcondition As String = suppliername

                        Dim sqlString As String = ""

                        If int_status <> 2 Then

                            ' Each value is cut to the width given in its Left call, from 6 for
                            ' the preset account to 34 for bg. The key is lnr cut to 16 characters
                            ' plus the company.
                            sqlString = "update imported_supplier set str_organisation_number = '" & toSQLstr(Left(supplierno, 14)) & "', " _
                             & "str_bgiro = '" & toSQLstr(Left(row1("bg") & "", 34)) & "', " _
                             & "str_pgiro = '" & toSQLstr(Left(row1("pg") & "", 13)) & "', " _
                             & "str_telephone = '" & toSQLstr(Left(row1("tel") & "", 20)) & "', " _
                             & "str_telephone2 = '" & toSQLstr(Left(row1("fax") & "", 20)) & "', " _
                             & "str_name = '" & toSQLstr(Left(row1("namn") & "", 50)) & "', " _
                             & "str_code_of_terms_of_payment = @str_code_of_terms_of_payment, " _
                             & "str_preacct = '" & toSQLstr(Left(row1("kto") & "", 6)) & "', " _
                             & "str_our_customer_number = '" & toSQLstr(Left(row1("ref") & "", 20)) & "' " _
                             & "where str_number = '" & toSQLstr(Left(row1("lnr") & "", 16)) & "' " _
                             & "and int_company = " & rs1("int_company")

                            Dim cmdSupplierUpdate As New SqlCommand(sqlString, conn2)
                            cmdSupplierUpdate.Parameters.AddWithValue("@str_code_of_terms_of_payment", paymentcondition)
                            updatedRows = cmdSupplierUpdate.ExecuteNonQuery()

                        End If


                        If updatedRows = 0 Then

                            sqlString = "insert into imported_supplier (str_number, str_organisation_number, str_bgiro, str_pgiro, " _
                            & "str_telephone, str_telephone2, str_name, str_code_of_terms_of_payment, str_preacct, str_our_customer_number, int_company) values ('" & toSQLstr(Left(row1("lnr") & "", 16)) & "', '" & toSQLstr(Left(supplierno, 14)) & "', " _
                            & "'" & toSQLstr(Left(row1("bg") & "", 34)) & "', " _
                            & "'" & toSQLstr(Left(row1("pg") & "", 13)) & "', " _
                            & "'" & toSQLstr(Left(row1("tel") & "", 20)) & "', " _
                            & "'" & toSQLstr(Left(row1("fax") & "", 20)) & "', " _
                            & "'" & toSQLstr(Left(row1("namn") & "", 50)) & "', " _
                            & "@str_code_of_terms_of_payment, " _
                            & "'" & toSQLstr(Left(row1("kto") & "", 6)) & "', " _
                            & "'" & toSQLstr(Left(row1("ref") & "", 20)) & "', " _
                            & "" & rs1("int_company") & ")"

                            Dim cmdSupplierInsert As New SqlCommand(sqlString, conn2)
                            cmdSupplierInsert.Parameters.AddWithValue("@str_code_of_terms_of_payment", paymentcondition)
                            updatedRows = cmdSupplierInsert.ExecuteNonQuery()

                        End If


                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantSuppliers: updatedRows = " & updatedRows & " on " & sqlString)
                        End If

                        z = z + 1

                        Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmd4.ExecuteNonQuery()

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantSuppliers: " & ex.Message.ToString)

                End Try

            Case 234

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_profitcentre where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    ' Profit centres come from rav in the dr database.
                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select * from rav")

                    For Each row1 In dt1.Rows

                        Dim updatedRows As Integer = 0

                        Dim ccstring As String = row1("avd")
                        ' Leading zeros are removed and the code is cut to 6 characters. "000120"
                        ' is stored as "120", and an all-zero code becomes an empty key.
                        ccstring = ccstring.TrimStart("0")

                        Dim namn As String = row1("namn")

                        Dim sqlString As String = ""

                        If int_status <> 2 Then

                            sqlString = "update imported_profitcentre set str_name = '" & toSQLstr(Left(namn, 255)) & "' " _
                           & "where str_code = '" & toSQLstr(Left(ccstring, 6)) & "' " _
                           & "and int_company = " & rs1("int_company")

                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If


                        If updatedRows = 0 Then

                            updatedRows = New SqlCommand("insert into imported_profitcentre (str_code, str_name, int_company) values ('" & toSQLstr(Left(ccstring, 6)) & "', " _
                                & "'" & toSQLstr(Left(namn, 255)) & "', " & rs1("int_company") & ")", conn2).ExecuteNonQuery()

                        End If


                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantProfitCentres: updatedRows = " & updatedRows & " on " & sqlString)
                        End If

                        z = z + 1

                        Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmd4.ExecuteNonQuery()

                    Next

                Catch ex As Exception
                    log("ERROR externalSyncImportBriljantProfitCentres: " & ex.Message.ToString)
                End Try

            Case 235

                Try

                    ' This case reads its settings from str_parameter4, 5, 6 and 9. str_parameter2
                    ' chooses the chart of accounts.
                    Dim briljantsSyncEndpoint As String = rs1("str_parameter4")
                    Dim briljantsSyncUsername As String = rs1("str_parameter5")
                    Dim briljantsSyncPassword As String = rs1("str_parameter6")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter9"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_account where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()

                    End If

                    ' The kpnr value is concatenated into the query as it stands, so it must be
                    ' valid in that position, e.g. a plain number.
                    Dim defaultkpnr = rs1("str_parameter2")

                    ' First pass: the accounts of the chosen plan in gkp on the ug database.
                    Dim gkpdt As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("ug", briljantsSyncSeatId, "select * from gkp where kpnr = " & defaultkpnr & "")

                    For Each row1 In gkpdt.Rows

                        ' Accounts are keyed by their first four characters, so "30101" and "3010"
                        ' map to the same row.
                        Dim accountno As String = Left(row1("kto"), 4)
                        Dim accountname As String = row1("namn")

                        Dim updatedRows As Integer = 0

                        Dim sqlString = ""

                        ' The update runs in resync too, because this case has no int_status
                        ' check. Rows inserted by the first pass can be updated by the second.
                        sqlString = "update imported_account set str_text = '" & toSQLstr(Left(accountname, 59)) & "', int_projectallowed = 1, int_profitcentreallowed = 1 where str_number = '" & toSQLstr(Left(accountno, 6)) & "' and int_company = " & rs1("int_company")
                        updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        If updatedRows = 0 Then
                            sqlString = "insert into imported_account (str_number, str_text, int_projectallowed, int_profitcentreallowed, int_company) values ('" & toSQLstr(Left(accountno, 6)) & "', " _
                                    & "'" & toSQLstr(Left(accountname, 59)) & "', " _
                                    & "1, " _
                                    & "1, " _
                                    & "" & rs1("int_company") & ")"
                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()
                        End If

                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantAccounts: updatedRows = " & updatedRows & " on " & sqlString)
                        End If

                        Dim cmdSyncTime As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmdSyncTime.ExecuteNonQuery()
                    Next

                    Dim z As Integer = 0

                    ' Second pass: accounts from rkp in the dr database. They upsert the same
                    ' keys, so a name here replaces the gkp name for the same account.
                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dr", briljantsSyncSeatId, "select * from rkp")

                    For Each row1 In dt1.Rows

                        Dim accountno As String = Left(row1("kto"), 4)
                        Dim accountname As String = row1("namn")

                        Dim updatedRows As Integer = 0

                        Dim sqlString = ""

                        sqlString = "update imported_account set str_text = '" & toSQLstr(Left(accountname, 59)) & "', int_projectallowed = 1, int_profitcentreallowed = 1 where str_number = '" & toSQLstr(Left(accountno, 6)) & "' and int_company = " & rs1("int_company")
                        updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        If updatedRows = 0 Then
                            sqlString = "insert into imported_account (str_number, str_text, int_projectallowed, int_profitcentreallowed, int_company) values ('" & toSQLstr(Left(accountno, 6)) & "', " _
                                    & "'" & toSQLstr(Left(accountname, 59)) & "', " _
                                    & "1, " _
                                    & "1, " _
                                    & "" & rs1("int_company") & ")"

                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()
                        End If

                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantAccounts: updatedRows = " & updatedRows & " on " & sqlString)
                        End If

                        z = z + 1

                        Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmd4.ExecuteNonQuery()

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantAccounts: " & ex.Message.ToString)

                End Try

            ' No import runs for this type; resync only clears the deletable imported_currency
            ' rows.
            Case 236

                If int_status = 2 Then

                    Dim cmdDelete As New SqlCommand("delete from imported_currency where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                    cmdDelete.ExecuteNonQuery()
                End If

            Case 237

                Try

                    Dim briljantsSyncEndpoint As String = rs1("str_parameter2")
                    Dim briljantsSyncUsername As String = rs1("str_parameter3")
                    Dim briljantsSyncPassword As String = rs1("str_parameter4")
                    Dim briljantsSyncSeatId As Integer = Integer.Parse(rs1("str_parameter5"))

                    If int_status = 2 Then
                        log("Resync")
                        Dim cmdDelete As New SqlCommand("delete from imported_project where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                        cmdDelete.ExecuteNonQuery()
                    End If

                    Dim z As Integer = 0

                    ' Projects come from tpr in the dt database, keyed by project code cut to 10
                    ' characters.
                    Dim dt1 As DataTable = GetBriljantSoapClient(briljantsSyncEndpoint, briljantsSyncUsername, briljantsSyncPassword).GetData("dt", briljantsSyncSeatId, "select * from tpr")

                    For Each row1 In dt1.Rows

                        Dim updatedRows As Integer = 0

                        Dim project As String = row1("proj")
                        Dim projectname As String = row1("ben")
                        ' avsl must convert to Integer; DBNull or text throws and ends the case. A
                        ' value of 0 means open and leaves the closure date empty. Any other value
                        ' is stored both as the closure text and as int_closed.
                        Dim closed As Integer = row1("avsl")
                        Dim closureDate As String = If(closed = 0, "", toSQLstr(closed))

                        Dim sqlString = ""

                        If int_status <> 2 Then


                            ' Besides name and closure, every other descriptive column is reset to
                            ' an empty string on each update.
                            sqlString = "update imported_project set str_name = '" & toSQLstr(Left(projectname, 50)) & "', str_date_of_beginning = '', str_date_of_end = '', str_date_of_closure = '" & toSQLstr(Left(closureDate, 50)) & "', str_responsible_of_project = '', str_customer_number = '', " _
                            & "str_customer_name = '', str_our_order_number = '', str_customer_order_number = '', str_customer_reference_name = '', str_telephone = '', " _
                            & "str_fax = '', str_note_about_workplace = '', str_note_about_workplace2 = '', str_note1 = '', str_note2 = '', " _
                            & "str_note3 = '', str_note4 = '', str_chart_of_accounts_type = '', int_closed = " & toSQLint(closed) & " " _
                            & "where str_code_of_project = '" & toSQLstr(Left(project, 10)) & "' " _
                            & "and int_company = " & rs1("int_company")

                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If

                        If updatedRows = 0 Then

                            sqlString = "insert into imported_project (str_code_of_project, str_name, str_date_of_beginning, str_date_of_end, str_date_of_closure, str_responsible_of_project, str_customer_number, str_customer_name, str_our_order_number, str_customer_order_number, str_customer_reference_name, str_telephone, str_fax, str_note_about_workplace, str_note_about_workplace2, str_note1, str_note2, str_note3, str_note4, str_chart_of_accounts_type, int_closed, int_company) values ('" & toSQLstr(Left(project, 10)) & "', " _
                                & "'" & toSQLstr(Left(projectname, 50)) & "', " _
                                & "'', '', '" & toSQLstr(Left(closureDate, 50)) & "', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '" & toSQLint(closed) & "', " _
                                & rs1("int_company") & ")"

                            updatedRows = New SqlCommand(sqlString, conn2).ExecuteNonQuery()

                        End If


                        If (updatedRows > 1) Then
                            log("WARNING! externalSyncImportBriljantProjects: updatedRows = " & updatedRows & " on " & sqlString)
                        End If

                        z = z + 1

                        Dim cmd4 As New SqlCommand("update external_sync_config set time_sync = getdate() where id = " & rs1("id"), conn3)
                        cmd4.ExecuteNonQuery()

                    Next

                Catch ex As Exception

                    log("ERROR externalSyncImportBriljantProjects: " & ex.Message.ToString)

                End Try


            ' No import runs for this type; resync only clears the deletable imported_discount
            ' rows.
            Case 238

                If int_status = 2 Then

                    Dim cmdDelete As New SqlCommand("delete from imported_discount where isnull(int_nodelete, 0) = 0 and int_company = " & rs1("int_company"), conn2)
                    cmdDelete.ExecuteNonQuery()
                End If

        End Select

    End Sub

End Module
