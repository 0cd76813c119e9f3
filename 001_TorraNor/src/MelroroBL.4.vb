Imports System.Data.SqlClient

Partial Module MelroroBL

    ''' <summary>
    ''' Runs the BL sync for the current sync configuration row.
    ''' </summary>
    Public Sub syncHandlerBL()

        ' Picks the dialect for the source queries below. The source counts as SQL when the BL
        ' connection string in str_parameter1 names the SQLOLEDB provider, and as Access
        ' otherwise. Later branches use this to choose date literals and one column name. The sub
        ' reads the current configuration row through rs1, writes through conn2 and stamps
        ' progress through conn3. It runs exactly one branch, chosen by int_resourcetype; a type
        ' that matches no branch does nothing.
        Dim datasource As String = "Access"
        If rs1.Item("str_parameter1").ToString().Contains("SQLOLEDB") Then
            datasource = "SQL"
        End If

        'Articles bl
        If rs1.Item("int_resourcetype") = 26 Then

            Try

                ' Each branch opens connbl from str_parameter1 first and closes it only as the
                ' last step of its Try. If anything throws in between, the Catch logs the message
                ' and the sub returns normally, so the caller goes on with its next configuration
                ' row.
                openblconnection(connbl, rs1.Item("str_parameter1"))

                ' When int_status is 2 (the supplier-payment branch logs this case as "Resync"),
                ' every branch first deletes the company's rows whose int_nodelete is null or 0.
                ' It then skips the update step, so every source row is inserted fresh. For any
                ' other status, existing rows are kept and each source row is upserted.
                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_article where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                ' Reads every product with no filter, so each run revisits the whole table. InPris
                ' becomes the buy price and Beskr the name, cut to 50 characters. ProdNr, cut to
                ' 16 characters, is the key together with the company.
                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Prod", connbl).ExecuteReader
                Do While rs3.Read

                    Dim rows As Integer = 0

                    ' rows starts at 0 and is filled only by the update, so on the resync path the
                    ' insert below always runs.
                    If int_status <> 2 Then

                        ' Appending an empty string turns a DBNull field into an empty string
                        ' before Left cuts it, a pattern repeated in most branches.
                        ' ExecuteNonQuery returns the number of rows changed, so 0 means this
                        ' article number does not exist yet for the company.
                        rows = New SqlCommand("update imported_article set dec_pricebuy = '" & toSQLdec(rs3.Item("InPris")) & "', " & _
                        "str_name = '" & toSQLstr(Left(rs3.Item("Beskr") & "", 50)) & "' " & _
                        "where str_no = '" & toSQLstr(Left(rs3.Item("ProdNr") & "", 16)) & "' " & _
                        "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    ' Reached with rows 0 when the update matched nothing or was skipped. The
                    ' insert applies the same truncations as the update, so the key written here
                    ' is the one the next run's update will match.
                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_article (str_no, dec_pricebuy, str_name, int_company) values ('" & toSQLstr(Left(rs3.Item("ProdNr") & "", 16)) & "', '" & toSQLdec(rs3.Item("InPris")) & "', " & _
                        "'" & toSQLstr(Left(rs3.Item("Beskr") & "", 50)) & "', " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                    End If

                    ' After each source row, the configuration row's time_sync gets the server
                    ' time through conn3. time_sync therefore moves forward row by row rather than
                    ' once at the end, and a run that stops midway leaves it at the last completed
                    ' row.
                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                Loop
                rs3.Close()

                ' Runs only after the reader is closed. On an exception this call is skipped,
                ' because control leaves for the Catch first.
                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLArticle: " & ee.Message)
            End Try

            'Customers bl
        ElseIf rs1.Item("int_resourcetype") = 27 Then

            Try
                'Customers
                openblconnection(connbl, rs1.Item("str_parameter1"))


                ' Same resync delete as the article branch, applied to imported_customer. Rows
                ' flagged with int_nodelete survive it.
                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_customer where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                ' Only customers with Passiv = 0 are read. A customer marked passive in the source
                ' is never updated again, and its imported row stays as it was unless the resync
                ' delete removes it.
                Dim rs As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Kund where Passiv = 0", connbl).ExecuteReader
                Do While rs.Read

                    Dim rows As Integer = 0

                    'Update
                    If int_status <> 2 Then
                        ' The update sets every mapped field with a fixed truncation length, and
                        ' the insert below must use the same lengths. str_invoice_address2 and
                        ' str_discount_agreement are cleared, and int_buildservice is set to 0 on
                        ' every run. The key is the source Id, cut to 50 characters, within the
                        ' company.
                        rows = New SqlCommand("update imported_customer set " & _
                            "str_corporateno = '" & toSQLstr(Left(rs.Item("Orgnr") & "", 15)) & "', " & _
                            "str_assigner = '" & toSQLstr(Left(rs.Item("Name") & "", 50)) & "', " & _
                            "str_invoice_name = '" & toSQLstr(Left(rs.Item("YourRef") & "", 100)) & "', " & _
                            "str_invoice_address1 = '" & toSQLstr(Left(rs.Item("Box") & "", 50)) & "', " & _
                            "str_invoice_address2 = '', " & _
                            "str_invoice_postcode = '" & toSQLstr(Left(rs.Item("Zip") & "", 20)) & "', " & _
                            "str_invoice_city = '" & toSQLstr(Left(rs.Item("City") & "", 50)) & "', " & _
                            "str_invoice_phone = '" & toSQLstr(Left(rs.Item("Telephone") & "", 50)) & "', " & _
                            "str_pricelist = '" & toSQLstr(Left(rs.Item("Prislista") & "", 50)) & "', " & _
                            "str_invoice_mobile = '" & toSQLstr(Left(rs.Item("Mobil") & "", 50)) & "', " & _
                            "str_invoice_fax = '" & toSQLstr(Left(rs.Item("Telefax") & "", 50)) & "', " & _
                            "str_invoice_email = '" & toSQLstr(Left(rs.Item("Email") & "", 80)) & "', " & _
                            "int_buildservice = '0', " & _
                            "str_discount_agreement = '', " & _
                            "str_paycond = '" & toSQLstr(Left(rs.Item("BetVillkor") & "", 50)) & "' " & _
                            "where str_no = '" & toSQLstr(Left(rs.Item("Id") & "", 50)) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    'If no updates, insert
                    If rows = 0 Then
                        ' Inserts the same columns with the same truncations as the update above.
                        ' When adding or changing a field, edit both statements, or inserted and
                        ' updated rows will differ.
                        Call New SqlCommand("insert into imported_customer (int_company, str_no, str_corporateno, str_assigner, " & _
                            "str_invoice_name, str_invoice_address1, str_invoice_address2, " & _
                            "str_invoice_postcode, str_invoice_city, str_invoice_phone, " & _
                            "str_pricelist, str_invoice_mobile, str_invoice_fax, " & _
                            "str_invoice_email, int_buildservice, str_discount_agreement, " & _
                            "str_paycond " & _
                            ") values (" & _
                            "" & rs1.Item("int_company") & ", " & _
                            "'" & toSQLstr(Left(rs.Item("Id") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Orgnr") & "", 15)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Name") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("YourRef") & "", 100)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Box") & "", 50)) & "', " & _
                            "'', " & _
                            "'" & toSQLstr(Left(rs.Item("Zip") & "", 20)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("City") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Telephone") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Prislista") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Mobil") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Telefax") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Email") & "", 80)) & "', " & _
                            "'0', '', " & _
                            "'" & toSQLstr(Left(rs.Item("BetVillkor") & "", 50)) & "'" & _
                            ")", conn2).ExecuteNonQuery()
                    End If

                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()

                Loop
                rs.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLCustomer: " & ee.Message)
            End Try

            'Customerinvoices
        ElseIf rs1.Item("int_resourcetype") = 28 Then

            Try


                ' Two connections are opened on the same source. connbl carries the outer invoice
                ' reader, which stays open while connbl2 runs the order-line query for each
                ' invoice. Both are closed at the end of the branch.
                openblconnection(connbl, rs1.Item("str_parameter1"))
                openblconnection(connbl2, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_invoice where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                Dim sqlString As String = ""

                ' A normal run reads only invoices dated no earlier than one year before today.
                ' The resync path uses a fixed early cutoff instead, so all history is imported.
                ' Access needs the date between # signs; the SQL dialect takes a quoted string.
                If datasource = "Access" Then
                    sqlString = "select *, KundFakt.Id as KundFaktId, KundFakt.FaktDatum as KundFaktFaktDatum," & _
                        " Ord.Pt as OrdPt" & _
                        " from KundFakt, Ord where Ord.OrderNr = KundFakt.OrderNr And KundFakt.FaktDatum >= #" & _
                        IIf(int_status = 2, "1970-01-01", DateAdd("yyyy", -1, Now.Date)) & _
                        "#"
                Else
                    ' For SQL, the date from one year back is turned into text by the current
                    ' culture and its hyphens are removed. A culture that prints yyyy-MM-dd
                    ' therefore yields yyyyMMdd, and the query depends on that output shape. The
                    ' join keeps only invoices whose order exists in Ord.
                    sqlString = "select *, KundFakt.Id as KundFaktId, KundFakt.FaktDatum as KundFaktFaktDatum," & _
                        " Ord.Pt as OrdPt" & _
                        " from KundFakt, Ord where Ord.OrderNr = KundFakt.OrderNr And KundFakt.FaktDatum >= '" & _
                        IIf(int_status = 2, "19700101", Replace(DateAdd("yyyy", -1, Now.Date), "-", "", 1, -1, CompareMethod.Binary)) & _
                        "'"
                End If

                Dim rs As OleDb.OleDbDataReader
                ' The rethrow adds the full query text to the exception message, and that message
                ' is what this branch's Catch logs. The provider's own error is kept only as the
                ' inner exception.
                Try
                    rs = New OleDb.OleDbCommand(sqlString, connbl).ExecuteReader
                Catch ex As Exception
                    Throw New Exception(String.Format("Error executing sqlString = {0}", sqlString), ex)
                End Try


                Do While rs.Read

                    Dim rows As Integer = 0

                    ' OrdPt is the project on the order itself and is used only when no order line
                    ' has a Pt of its own. BeloppSek is the amount of the whole invoice and is
                    ' written unchanged to every project row of this invoice.
                    Dim ptRs As Object = rs.Item("OrdPt")
                    Dim beloppSek As Decimal = toSQLdec(rs.Item("BeloppSek"))
                    Dim orderNr As Object = Nothing

                    ' The join exposes the order number as OrderNr on SQL and as Ord.OrderNr on
                    ' Access, so the column name is chosen by datasource.
                    If datasource = "SQL" Then
                        orderNr = rs.Item("OrderNr")
                    Else
                        orderNr = rs.Item("Ord.OrderNr")
                    End If

                    ' OleDb binds ? markers by position, so the name @OrderNr given below serves
                    ' only as a label for the single value.
                    Dim sqlLines As String = "select * from OrderLn where OrderNr = ?"

                    'Summera raderna som ger Pt
                    Dim rsLines As OleDb.OleDbDataReader
                    Try

                        Dim linesCmd As New OleDb.OleDbCommand(sqlLines, connbl2)
                        linesCmd.Parameters.AddWithValue("@OrderNr", orderNr)
                        rsLines = linesCmd.ExecuteReader

                    Catch ex As Exception
                        Throw New Exception(String.Format("Error executing sqlLines = {0}", sqlLines), ex)
                    End Try
                    ' Lines are grouped by project. lineDict sums PrisNetto per non-empty Pt,
                    ' linePriceSum totals all lines, and a DBNull price counts as 0. Example:
                    ' lines (P1, 100), (P1, 50) and (P2, 30) give lineDict {P1: 150, P2: 30} and
                    ' linePriceSum 180.
                    Dim linePriceSum As Decimal = 0
                    Dim lineDict As New Dictionary(Of String, Decimal)
                    Do While rsLines.Read()
                        Dim linePt As Object = rsLines.Item("Pt")
                        Dim linePriceNetto As Object = rsLines.Item("PrisNetto")
                        If IsDBNull(linePriceNetto) Then
                            linePriceNetto = 0.0
                        End If
                        Try
                            linePriceSum += linePriceNetto

                            ' AndAlso keeps the comparison with "" from running on a DBNull Pt.
                            ' Lines without a Pt only add to linePriceSum.
                            If Not IsDBNull(linePt) AndAlso linePt <> "" Then
                                If lineDict.ContainsKey(linePt) Then
                                    lineDict(linePt) += linePriceNetto
                                Else
                                    lineDict(linePt) = linePriceNetto
                                End If
                            End If
                        Catch ex As Exception
                            Throw New Exception("Error summing up the project rows", ex)
                        End Try
                    Loop
                    rsLines.Close()
                    ' When no line had a Pt, the whole line total goes to the order's Pt, so each
                    ' invoice still produces at least one row. Example: lines (empty, 100) and
                    ' (empty, 20) with OrdPt P9 give {P9: 120}.
                    If lineDict.Count = 0 Then
                        lineDict.Add(ptRs, linePriceSum)
                    End If

                    Dim invoiceType As String = "F"
                    ' The type comes from the text of OrderSummaNetto. A leading minus sign gives
                    ' K; any other first character leaves F.
                    If Left(rs.Item("OrderSummaNetto"), 1) = "-" Then
                        invoiceType = "K"
                    End If


                    ' Each project key becomes its own imported_invoice row, matched by
                    ' KundFaktId, company and the three segments that getProjectSegments cuts from
                    ' pt. An invoice split across two projects therefore gives two rows: both
                    ' carry the same dec_invoice_total, and each has its own dec_sum.
                    For Each item As KeyValuePair(Of String, Decimal) In lineDict
                        Dim sqlCode As String = ""
                        Try
                            Dim pt As String = item.Key
                            Dim priceNetto As Decimal = item.Value


                            ' rows is declared once per invoice and not reset per project key. On
                            ' the normal path each iteration overwrites it with this update's
                            ' count before the test below; on the resync path it stays 0.
                            If int_status <> 2 Then

                                sqlCode = "update imported_invoice set " & _
                                    "time_invoicedate = '" & toSQLstr(Left(rs.Item("KundFaktFaktDatum") & "", 20)) & "', " & _
                                    "str_customername = '" & toSQLstr(Left(rs.Item("Name") & "", 50)) & "', " & _
                                    "str_invoicetype = '" & toSQLstr(Left(invoiceType, 10)) & "', " & _
                                    "dec_sum = '" & toSQLdec(priceNetto) & "', " & _
                                    "dec_invoice_total = '" & beloppSek & "' " & _
                                    "where int_documentno = '" & toSQLstr(rs.Item("KundFaktId")) & "' " & _
                                    "and int_company = " & rs1.Item("int_company") & " " & _
                                    "and int_project0 = " & toSQLint(getProjectSegments(pt, 0)) & " " & _
                                    "and int_project1 = " & toSQLint(getProjectSegments(pt, 1)) & " " & _
                                    "and int_project2 = " & toSQLint(getProjectSegments(pt, 2))
                                rows = New SqlCommand(sqlCode, conn2).ExecuteNonQuery

                            End If

                            If rows = 0 Then

                                ' The insert also writes the full pt text to str_project, which
                                ' the update leaves alone, because the segments cut from pt are
                                ' part of the match.
                                sqlCode = "insert into imported_invoice (int_documentno, int_company, " & _
                                    "time_invoicedate, str_customername, " & _
                                    "str_invoicetype, dec_sum, dec_invoice_total" & _
                                    ", int_project0" & _
                                    ", int_project1" & _
                                    ", int_project2" & _
                                    ", str_project" & _
                                    ") values ('" & _
                                    toSQLstr(rs.Item("KundFaktId")) & "', " & _
                                    rs1.Item("int_company") & ", " & _
                                    "'" & toSQLstr(Left(rs.Item("KundFaktFaktDatum") & "", 20)) & "', " & _
                                    "'" & toSQLstr(Left(rs.Item("Name") & "", 50)) & "', " & _
                                    "'" & toSQLstr(Left(invoiceType, 10)) & "', " & _
                                    "'" & toSQLdec(priceNetto) & "', " & _
                                    "'" & beloppSek & "', " & _
                                    toSQLint(getProjectSegments(pt, 0)) & ", " & _
                                    toSQLint(getProjectSegments(pt, 1)) & ", " & _
                                    toSQLint(getProjectSegments(pt, 2)) & ", " & _
                                    "'" & toSQLstr(pt) & "'" & _
                                    ")"
                                Call New SqlCommand(sqlCode, conn2).ExecuteNonQuery()

                            End If


                        Catch ex As Exception
                            ' sqlCode holds whichever statement was built last, so the message
                            ' shows the failing update or insert. The exception ends the whole
                            ' invoice branch, not just the current invoice.
                            Throw New Exception(String.Format("Error inserting/updating invoice with sql: {0}", sqlCode), ex)
                        End Try
                    Next

                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()

                Loop
                rs.Close()

                closeblconnection(connbl)
                closeblconnection(connbl2)

            Catch ee As Exception
                log("Error externalSyncImportBLInvoice: " & ee.Message)
            End Try

            'Invoice payments
        ElseIf rs1.Item("int_resourcetype") = 162 Then

            Try


                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_invoice_payment where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                ' Payments come from the same invoice-to-order join but with no date limit, so
                ' every invoice is revisited on each run. Only invoices whose Betald field is true
                ' lead to a write.
                Dim rs As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select *, KundFakt.Id as KundFaktId, " & _
                                                                         "KundFakt.FaktDatum as KundFaktFaktDatum, " & _
                                                                         "Ord.Pt as OrdPt" & _
                                                                         " from KundFakt, Ord " & _
                                                                         "where Ord.OrderNr = KundFakt.OrderNr", _
                                                                         connbl).ExecuteReader
                Do While rs.Read

                    Dim rows As Integer = 0
                    Dim lastPayDate As String = ""
                    ' Betald is used directly as a Boolean. An unpaid invoice neither touches an
                    ' existing payment row nor stamps time_sync.
                    If rs.Item("Betald") Then
                        'Insert or update

                        If IsDBNull(rs.Item("LastBetDatum")) Then
                            lastPayDate = ""
                        Else
                            lastPayDate = rs.Item("LastBetDatum")
                        End If

                        ' The amount stored is the invoice's OrderSummaNetto; there is no separate
                        ' payment figure. The date is LastBetDatum, or an empty string when that
                        ' field is DBNull, cut to 20 characters.
                        Dim sum As Decimal = toSQLdec(rs.Item("OrderSummaNetto"))

                        Dim InvoiceNum As String = toSQLstr(rs.Item("KundFaktId"))

                        lastPayDate = toSQLstr(Left(lastPayDate, 20))

                        Dim sqlCode As String

                        ' This branch binds values as named SqlClient parameters. The update
                        ' matches on company and document number only, with no project segment, so
                        ' each invoice maps to a single payment row.
                        If int_status <> 2 Then
                            'Update
                            sqlCode = "update imported_invoice_payment set dec_sum = @dec_sum, " & _
                                "time_payment_date = @time_payment_date " & _
                                "where int_company = @int_company and int_documentno = @int_documentno"

                            Dim cmd3 As New SqlCommand(sqlCode, conn2)

                            cmd3.Parameters.AddWithValue("@int_company", rs1.Item("int_company"))
                            cmd3.Parameters.AddWithValue("@dec_sum", sum)
                            cmd3.Parameters.AddWithValue("@int_documentno", InvoiceNum)
                            cmd3.Parameters.AddWithValue("@time_payment_date", lastPayDate)

                            rows = cmd3.ExecuteNonQuery
                        End If

                        ' The insert binds the same four values as the update, so a row inserted
                        ' on one run is found by the update on the next.
                        If rows = 0 Then
                            'Insert

                            sqlCode = "insert into imported_invoice_payment (int_company, dec_sum, int_documentno, time_payment_date) " & _
                                        "values (@int_company, @dec_sum, @int_documentno, @time_payment_date)"


                            Dim cmd2 As New SqlCommand(sqlCode, conn2)

                            cmd2.Parameters.AddWithValue("@int_company", rs1.Item("int_company"))
                            cmd2.Parameters.AddWithValue("@dec_sum", sum)
                            cmd2.Parameters.AddWithValue("@int_documentno", InvoiceNum)
                            cmd2.Parameters.AddWithValue("@time_payment_date", lastPayDate)

                            rows = cmd2.ExecuteNonQuery
                        End If

                        counter += 1

                        'Insert time sync
                        Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                                       "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                    End If
                Loop
                rs.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLInvoicePayment: " & ee.Message)
            End Try


            'Prices
        ElseIf rs1.Item("int_resourcetype") = 29 Then

            Try


                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_price where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                ' Standard prices: each product gives five rows, one for each column UtPris1 to
                ' UtPris5, with the list number 1 to 5 as str_pricelist. Example: a product with
                ' UtPris2 = 80 writes dec_price 80 under pricelist '2'. These rows do not stamp
                ' time_sync.
                Dim rs As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Prod", connbl).ExecuteReader
                Do While rs.Read

                    For i = 1 To 5

                        Dim rows As Integer = 0

                        If int_status <> 2 Then
                            rows = New SqlCommand("update imported_price set dec_price = '" & toSQLdec(rs.Item("UtPris" & i)) & "' " & _
                                "where str_pricelist = '" & i & "' " & _
                                "and str_no = '" & toSQLstr(Left(rs.Item("ProdNr") & "", 50)) & "' " & _
                                "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                        End If

                        If rows = 0 Then
                            Call New SqlCommand("insert into imported_price (str_pricelist, str_no, dec_price, int_company) " & _
                                "values ('" & i & "', '" & toSQLstr(Left(rs.Item("ProdNr") & "", 50)) & "', " & _
                                "'" & toSQLdec(rs.Item("UtPris" & i)) & "', " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                        End If
                    Next
                Loop
                rs.Close()

                ' Collects every customer that has at least one KundRabatt row, mapped to that
                ' customer's standard price list number. The Hashtable key is the id as a string.
                ' If the distinct query returns one id with two Prislista values, the row read
                ' later overwrites the earlier one.
                rs = New OleDb.OleDbCommand("select distinct KundId, Prislista from Kund, KundRabatt where " & _
                                                                                "Kund.Id = KundRabatt.KundId", connbl).ExecuteReader
                Dim cusRow As New Hashtable()
                Do While rs.Read
                    cusRow(CStr(rs.Item("KundId"))) = rs.Item("Prislista")
                Loop
                rs.Close()

                ' For each customer, every product is read with that customer's list price, chosen
                ' by column name: a Prislista of 3 selects UtPris3, aliased as UtPris. The left
                ' join keeps products without an agreement, whose discount columns come back as
                ' DBNull. CInt throws on a non-numeric Prislista, which ends the branch.
                For Each cusnr In cusRow.Keys

                    rs = New OleDb.OleDbCommand("select ProdNr, InPris, UtPris" & CInt(cusRow(cusnr)) & _
                                                " as UtPris, " & _
                                                "KundRabatt.Pris as RabattPris, " & _
                                                "KundRabatt.Rabatt as RabattProcent, " & _
                                                "KundRabatt.TG as RabattTG " & _
                                                "from Prod " & _
                                                "left join (select * from KundRabatt where KundId = '" & toSQLstr(cusnr) & "') as KundRabatt " & _
                                                "on KundRabatt.Id = Prod.ProdNr", connbl).ExecuteReader

                    ' The rows are buffered as late-bound anonymous objects. This lets the reader
                    ' close and the whole customer set be inspected before any write happens.
                    Dim priceArray As New List(Of Object)

                    Try
                        While rs.Read

                            priceArray.Add(New With {Key .ProdNr = rs.Item("ProdNr"), Key .OutPrice = rs.Item("UtPris"), Key .InPrice = rs.Item("InPris"),
                                Key .DiscountPercent = rs.Item("RabattProcent"), Key .DiscountPrice = rs.Item("RabattPris"), Key .DiscountTg = rs.Item("RabattTG")})
                        End While
                        rs.Close()
                    Catch ex As Exception
                        ' Logs both the message and any inner message before rethrowing, so the
                        ' branch's Catch logs the failure a second time under its own prefix.
                        log(String.Format("Error populating PriceDictionary {0} {1}", ex.Message, If(ex.InnerException Is Nothing, "", ex.InnerException.Message)))
                        Throw New Exception("Error populating PriceDictionary", ex)
                    End Try

                    'debug
                    Dim itemIsDiscount As Boolean = priceArray.Any(Function(o) o.DiscountPercent.ToString > "0")
                    ' These flags are computed per customer across all its products, by comparing
                    ' text. A value counts when its ToString sorts above "0": "5" passes, while ""
                    ' from DBNull and "-5" do not. "0,0000" also passes as text because it is
                    ' longer than "0", which is why the price test excludes it by name.
                    Dim itemIsDiscountPrice As Boolean = priceArray.Any(Function(o) (o.DiscountPrice.ToString > "0") And (o.DiscountPrice.ToString <> "0,0000"))
                    Dim itemIsDiscountTg As Boolean = priceArray.Any(Function(o) o.DiscountTg.ToString > "0")
                    If (itemIsDiscountTg = True And itemIsDiscountPrice = True) Or (itemIsDiscountTg = True And itemIsDiscount = True) Or (itemIsDiscountPrice = True And itemIsDiscount = True) Then
                        Dim discountPricelist As String() = priceArray.Select(Function(o) String.Format("{0}, {1}, {2}, {3}, {4}, {5}", o.ProdNr, o.OutPrice, o.InPrice, o.DiscountPercent, o.DiscountPrice, o.DiscountTg)).ToArray()
                    End If

                    ' For each product, the first match wins: a fixed discount price, then a
                    ' percentage off the list price, then a price derived from the buy price and
                    ' TG, and finally the plain list price.
                    Try
                        For Each price In priceArray

                            'To determine the correct discount level, I assume the discounts are listed in order of
                            'applicability.
                            Dim correctDiscount As String = ""

                            Try
                                If correctDiscount = "" Then
                                    ' Same text test as itemIsDiscountPrice. When the test passes,
                                    ' the fixed price text is used exactly as read.
                                    If price.DiscountPrice.ToString > "0" AndAlso price.DiscountPrice.ToString <> "0,0000" Then
                                        'there is discountPrice so we don't care about discount or discountTg
                                        correctDiscount = price.DiscountPrice.ToString
                                    End If
                                End If

                                If correctDiscount = "" Then
                                    ' The percentage applies only when some product of this
                                    ' customer has one and this product's value is not empty.
                                    ' Example: OutPrice 200 with DiscountPercent 10 gives 200 * 90
                                    ' / 100 = 180. A product with 0 percent gets its list price
                                    ' back through the same formula. The Double result is stored
                                    ' in a String through current-culture formatting.
                                    If itemIsDiscount And Not price.DiscountPercent.ToString = "" Then
                                        'there is no discountPrice, but there is Discount
                                        correctDiscount = Double.Parse(price.OutPrice.ToString) * (100 - Double.Parse(price.DiscountPercent.ToString)) / 100
                                    End If
                                End If

                                If correctDiscount = "" Then
                                    ' Divides the buy price by one minus TG as a fraction.
                                    ' Example: InPrice 60 with TG 40 gives 60 / 0.6 = 100. This
                                    ' step is tried only when no fixed price or percentage was
                                    ' chosen.
                                    If itemIsDiscountTg And Not price.DiscountTg.ToString = "" Then
                                        'there is only Discount Tg
                                        correctDiscount = Double.Parse(price.InPrice.ToString) / (1 - (Double.Parse(price.DiscountTg.ToString) / 100))
                                    End If
                                End If

                                'If there is no discount at all we use the standard price
                                If correctDiscount = "" Then
                                    correctDiscount = price.OutPrice
                                End If

                            Catch er As Exception
                                ' Any parse or conversion failure in the selection is logged with
                                ' the product's six values, and Continue For skips just that
                                ' product, so one bad row does not stop the rest of the customer's
                                ' prices.
                                log(String.Format("{0}, {1}, {2}, {3}, {4}, {5}", price.ProdNr, price.OutPrice, price.InPrice, price.DiscountPercent, price.DiscountPrice, price.DiscountTg))
                                Continue For
                            End Try

                            Dim rows As Integer = 0
                            If int_status <> 2 Then
                                ' Customer prices are stored under pricelist '0' followed by the
                                ' customer id, so customer 123 becomes '0123'. This keeps them
                                ' apart from the standard lists '1' to '5' and matches the codes
                                ' that the pricelist branch creates.
                                rows = New SqlCommand("update imported_price set dec_price = '" & toSQLdec(correctDiscount) & "' " & _
                                    "where str_pricelist = '0" & toSQLstr(cusnr) & "' " & _
                                    "and str_no = '" & toSQLstr(Left(price.ProdNr & "", 50)) & "' " & _
                                    "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                            End If

                            If rows = 0 Then
                                Call New SqlCommand("insert into imported_price (str_pricelist, str_no, dec_price, int_company) " & _
                                    "values ('0" & toSQLstr(cusnr) & "', '" & toSQLstr(Left(price.ProdNr & "", 50)) & "', " & _
                                    "'" & toSQLdec(correctDiscount) & "', " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                            End If
                            counter += 1

                            'Insert time sync
                            Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                                "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()

                        Next
                    Catch dbWriteEx As Exception
                        ' A failing write ends the whole price branch. It is logged here and
                        ' logged again by the branch's Catch.
                        log(String.Format("Error writing to db {0}", dbWriteEx.Message))
                        Throw New Exception("Error writing to db", dbWriteEx)
                    End Try


                Next

                ' Only connbl needs closing here, because each customer's reader was closed inside
                ' the loop.
                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLPrice:" & ee.Message)
            End Try


            'Pricelists
        ElseIf rs1.Item("int_resourcetype") = 30 Then
            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_pricelist where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                'Standard pricelists
                For i = 1 To 5
                    ' The five standard lists always get codes '1' to '5' and names 'Prislista 1'
                    ' to 'Prislista 5', whatever the source holds. These rows do not stamp
                    ' time_sync.
                    Dim rows As Integer = 0
                    If int_status <> 2 Then
                        rows = New SqlCommand("update imported_pricelist set str_name = '" & _
                                              "Prislista " & i & "' where str_no = '" & i & "' and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_pricelist (str_no, str_name, int_company) " & _
                                       "values ('" & i & "', 'Prislista " & i & "', " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                    End If
                Next

                'Customer specific pricelists
                Dim rs As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select distinct KundId, Name from KundRabatt, Kund where KundRabatt.KundId = Kund.Id ", connbl).ExecuteReader
                ' Creates one list for each customer that has KundRabatt rows. Its code is '0'
                ' plus the customer id, the same code the price branch uses for that customer's
                ' prices, and its name is the customer name cut to 50 characters.
                Do While rs.Read
                    Dim rows As Integer = 0
                    If int_status <> 2 Then
                        rows = New SqlCommand("update imported_pricelist set " & _
                            "str_name = '" & toSQLstr(Left(rs.Item("Name") & "", 50)) & "' " & _
                            "where str_no = '0" & toSQLstr(rs.Item("KundId")) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_pricelist (str_no, str_name, int_company) " & _
                            "values ('0" & toSQLstr(rs.Item("KundId")) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Name") & "", 50)) & "', " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                    End If
                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()

                Loop
                rs.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLPricelist: " & ee.Message)
            End Try

            'Supplierinvoices
        ElseIf rs1.Item("int_resourcetype") = 31 Then
            Try


                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_supplierinvoice where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                Dim sqlstring As String = ""

                If datasource = "Access" Then
                    ' Supplier invoice lines are grouped per invoice and project. Belopp from
                    ' SubTr rows with Ursprung 'L' is summed per Pt into BeloppSek, while the
                    ' invoice's own BeloppSek is kept as BeloppSekIncMoms. Example: SubTr rows
                    ' (P1, 100), (P1, 20) and (P2, 50) give two rows, 120 for P1 and 50 for P2,
                    ' each with the same invoice total.
                    sqlstring = "select LopNr, SubTr.Pt as Pt, FaktDatum, FaktNr, Lev.Name as Name, " & _
                        "BeloppSek as BeloppSekIncMoms, sum(Belopp) as BeloppSek, " & _
                        "Betald, LastBetDatum from Levfakt, SubTr, Lev" & _
                        " where Levfakt.Id = SubTr.BatchId" & _
                        " and Levfakt.LevId = Lev.Id" & _
                        " and FaktDatum >= #" & _
                        IIf(int_status = 2, "1970-01-01", DateAdd("yyyy", -1, Now.Date)) & _
                        "# " & _
                        "and SubTr.Ursprung = 'L' " & _
                        "group by LopNr, SubTr.Pt, FaktDatum, FaktNr, Lev.Name, Betald, LastBetDatum, BeloppSek"
                Else
                    ' Same query in the SQL dialect. As in the customer invoice branch, the
                    ' one-year cutoff relies on the culture's date text losing its hyphens.
                    sqlstring = "select LopNr, SubTr.Pt as Pt, FaktDatum, FaktNr, Lev.Name as Name, " & _
                        "BeloppSek as BeloppSekIncMoms, sum(Belopp) as BeloppSek, " & _
                        "Betald, LastBetDatum from Levfakt, SubTr, Lev" & _
                        " where Levfakt.Id = SubTr.BatchId" & _
                        " and Levfakt.LevId = Lev.Id" & _
                        " and FaktDatum >= '" & _
                        IIf(int_status = 2, "19700101", Replace(DateAdd("yyyy", -1, Now.Date), "-", "", 1, -1, CompareMethod.Binary)) & _
                        "' " & _
                        "and SubTr.Ursprung = 'L' " & _
                        "group by LopNr, SubTr.Pt, FaktDatum, FaktNr, Lev.Name, Betald, LastBetDatum, BeloppSek"
                End If

                Dim rs As OleDb.OleDbDataReader = New OleDb.OleDbCommand(sqlstring, connbl).ExecuteReader

                Do While rs.Read

                    ' Rows without a project are skipped entirely and do not stamp time_sync.
                    ' OrElse keeps the comparison with "" from ever seeing DBNull.
                    If rs.Item("Pt") Is DBNull.Value OrElse rs.Item("Pt") = "" Then
                        Continue Do 'Skip datarow
                    End If

                    Dim rows As Integer = 0
                    Dim invoiceType As String = "F"

                    ' The type follows the sign of the per-project sum, so one invoice can be K
                    ' for one project and F for another.
                    If rs.Item("BeloppSek") < 0 Then
                        invoiceType = "K"
                    End If

                    If int_status <> 2 Then

                        ' Matched by LopNr, company and the three project segments, as in the
                        ' customer invoice branch. The supplier's own invoice number FaktNr is
                        ' stored but is not part of the key.
                        rows = New SqlCommand("update imported_supplierinvoice set " & _
                            "time_supplierinvoicedate = '" & toSQLstr(Left(rs.Item("FaktDatum") & "", 20)) & "', " & _
                            "str_suppliername = '" & toSQLstr(Left(rs.Item("Name") & "", 50)) & "', " & _
                            "str_supplierinvoicetype = '" & toSQLstr(Left(invoiceType, 10)) & "', " & _
                            "dec_sum = '" & toSQLdec(rs.Item("BeloppSek")) & "', " & _
                            "str_supplierinvoiceno = '" & toSQLstr(Left(rs.Item("FaktNr") & "", 50)) & "', " & _
                            "dec_invoice_total = '" & toSQLdec(rs.Item("BeloppSekIncMoms")) & "' " & _
                            "where int_documentno = '" & toSQLstr(Left(rs.Item("LopNr") & "", 50)) & "' " & _
                            "and int_company = " & rs1.Item("int_company") & " " & _
                            "and int_project0 = " & toSQLint(getProjectSegments(rs.Item("Pt"), 0)) & " " & _
                            "and int_project1 = " & toSQLint(getProjectSegments(rs.Item("Pt"), 1)) & "  " & _
                            "and int_project2 = " & toSQLint(getProjectSegments(rs.Item("Pt"), 2)), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_supplierinvoice (int_project0, int_project1, int_project2" & _
                            ", str_project" & _
                            ", int_documentno, int_company, time_supplierinvoicedate, str_suppliername, " & _
                            "str_supplierinvoicetype, dec_sum, str_supplierinvoiceno, " & _
                            "dec_invoice_total " & _
                            ") values (" & _
                            toSQLint(getProjectSegments(rs.Item("Pt"), 0)) & ", " & _
                            toSQLint(getProjectSegments(rs.Item("Pt"), 1)) & ", " & _
                            toSQLint(getProjectSegments(rs.Item("Pt"), 2)) & ", " & _
                            "'" & toSQLstr(rs.Item("Pt")) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("LopNr") & "", 50)) & "', " & _
                            rs1.Item("int_company") & ", " & _
                            "'" & toSQLstr(Left(rs.Item("FaktDatum") & "", 20)) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("Name") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(invoiceType, 10)) & "', " & _
                            "'" & toSQLdec(rs.Item("BeloppSek")) & "', " & _
                            "'" & toSQLstr(Left(rs.Item("FaktNr") & "", 50)) & "', " & _
                            "'" & toSQLdec(rs.Item("BeloppSekIncMoms")) & "' " & _
                            ")", conn2).ExecuteNonQuery()
                    End If

                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()

                Loop
                rs.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLSupplierinvoice: " & ee.Message)
            End Try

            'Supplierinvoicepayments
        ElseIf rs1.Item("int_resourcetype") = 163 Then

            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))


                ' Logs the resync before deleting, and it is the only branch that does so.
                If int_status = 2 Then
                    log("Resync")
                    Dim cmd As New SqlCommand("delete from imported_supplierinvoice_payment where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                Dim sqlstring As String = ""
                If datasource = "Access" Then

                    ' Both dialects use a fixed start date instead of the one-year window and
                    ' carry no BeloppSekIncMoms. Grouping is again per invoice and Pt, so one paid
                    ' invoice can produce several source rows.
                    sqlstring = "select LopNr, SubTr.Pt as Pt, FaktDatum, FaktNr, Lev.Name as Name, " & _
                        "sum(Belopp) as BeloppSek, Betald, LastBetDatum from Levfakt, SubTr, Lev" & _
                        " where Levfakt.Id = SubTr.BatchId" & _
                        " and Levfakt.LevId = Lev.Id" & _
                        " and FaktDatum >= #2012-01-01# and SubTr.Ursprung = 'L' " & _
                        "group by LopNr, SubTr.Pt, FaktDatum, FaktNr, Lev.Name, Betald, LastBetDatum"
                Else
                    sqlstring = "select LopNr, SubTr.Pt as Pt, FaktDatum, FaktNr, Lev.Name as Name, " & _
                       "sum(Belopp) as BeloppSek, Betald, LastBetDatum from Levfakt, SubTr, Lev" & _
                       " where Levfakt.Id = SubTr.BatchId" & _
                       " and Levfakt.LevId = Lev.Id" & _
                       " and FaktDatum >= '20120101' and SubTr.Ursprung = 'L' " & _
                       "group by LopNr, SubTr.Pt, FaktDatum, FaktNr, Lev.Name, Betald, LastBetDatum"
                End If
                Dim counters As Integer = 0

                Dim rs As OleDb.OleDbDataReader = New OleDb.OleDbCommand(sqlstring, connbl).ExecuteReader
                Do While rs.Read

                    ' All values are read before the paid check; unpaid rows are then skipped
                    ' without a write or a time_sync stamp. A DBNull LastBetDatum becomes an empty
                    ' string.
                    Dim invoiceNum As String = toSQLstr(Left(rs.Item("LopNr") & "", 50))
                    Dim sum As Decimal = toSQLdec(rs.Item("BeloppSek"))
                    Dim paid As Boolean = rs.Item("Betald")
                    Dim lastPayDate As String = toSQLstr(Left(rs.Item("LastBetDatum") & "", 20))

                    If Not paid Then
                        Continue Do
                    End If
                    Dim rows As Integer = 0
                    ' The match key is company plus document number, with no project segment, the
                    ' same key as the customer payment branch.
                    If int_status <> 2 Then

                        'Add paymentdate to db

                        sqlstring = "update imported_supplierinvoice_payment set dec_sum = @dec_sum, " & _
                            "time_payment_date = @time_payment_date " & _
                            "where int_company = @int_company and int_documentno = @int_documentno"

                        Dim cmd As New SqlCommand(sqlstring, conn2)

                        cmd.Parameters.AddWithValue("@int_company", rs1.Item("int_company"))
                        cmd.Parameters.AddWithValue("@dec_sum", sum)
                        cmd.Parameters.AddWithValue("@int_documentno", invoiceNum)
                        cmd.Parameters.AddWithValue("@time_payment_date", lastPayDate)

                        rows = cmd.ExecuteNonQuery
                    End If

                    If rows = 0 Then

                        sqlstring = "insert into imported_supplierinvoice_payment (int_company, dec_sum, int_documentno, time_payment_date) " & _
                                    "values (@int_company, @dec_sum, @int_documentno, @time_payment_date)"

                        Dim cmd2 As New SqlCommand(sqlstring, conn2)

                        cmd2.Parameters.AddWithValue("@int_company", rs1.Item("int_company"))
                        cmd2.Parameters.AddWithValue("@dec_sum", sum)
                        cmd2.Parameters.AddWithValue("@int_documentno", invoiceNum)
                        cmd2.Parameters.AddWithValue("@time_payment_date", lastPayDate)

                        rows = cmd2.ExecuteNonQuery
                    End If

                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                                   "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                    counters += 1
                Loop
                rs.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("ERROR externalSyncImportBLSupplierinvoicePayment: " & ee.Message.ToString)
            End Try

            'Vouchers
        ElseIf rs1.Item("int_resourcetype") = 32 Then
            Try

                ' str_parameter2 holds the account numbers to leave out. The test below checks
                ' whether the account text occurs anywhere inside this text.
                Dim accNmbr As String = rs1.Item("str_parameter2") 'det här är kanske dumt - egentligen borde den vara flyttad ovanför där int_resourcetype = xx, men då måste nog fler blir avbockade.

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_voucher where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                Dim sqlstring As String = ""

                If datasource = "Access" Then

                    ' Voucher transactions are grouped per date, Pt, both texts, verification
                    ' number, origin, account and line, with Belopp summed. The left join to
                    ' VerHuv keeps transactions that have no header, whose VerHuvText then comes
                    ' back as DBNull. A normal run reads the last year; a resync reads everything.
                    sqlstring = "select Datum, sum(Belopp) as sumbelopp, Pt, VerTr.Text as VerTrText," & _
                        " VerHuv.Text as VerHuvText, VerTr.VerNo as VerTrVerNo, VerTr.Line as VerTrLine" & _
                        ", VerTr.Ursprung as VerTrUrsprung, VerTr.Kto as VerTrKto" & _
                        " from VerTr left join VerHuv on VerTr.VerSerie = VerHuv.VerSerie And VerTr.VerNo = VerHuv.VerNo" & _
                        " And VerTr.Period = VerHuv.Period where Datum >= #" & _
                        IIf(int_status = 2, "1970-01-01", DateAdd("yyyy", -1, Now.Date)) & _
                        "# " & _
                        "group by Datum, Pt, VerTr.Text, VerHuv.Text, VerTr.VerNo, VerTr.Ursprung, VerTr.Kto, VerTr.Line"
                Else
                    sqlstring = "Select Datum, sum(Belopp) As sumbelopp, Pt, VerTr.Text As VerTrText," & _
                        " VerHuv.Text As VerHuvText, VerTr.VerNo As VerTrVerNo, VerTr.Line As VerTrLine" & _
                        ", VerTr.Ursprung As VerTrUrsprung, VerTr.Kto as VerTrKto" & _
                        " from VerTr left join VerHuv on VerTr.VerSerie = VerHuv.VerSerie And VerTr.VerNo = VerHuv.VerNo" & _
                        " And VerTr.Period = VerHuv.Period where Datum >= '" & _
                        IIf(int_status = 2, "19700101", Replace(DateAdd("yyyy", -1, Now.Date), "-", "", 1, -1, CompareMethod.Binary)) & _
                        "' " & _
                        "group by Datum, Pt, VerTr.Text, VerHuv.Text, VerTr.VerNo, VerTr.Ursprung, VerTr.Kto, VerTr.Line"
                End If

                Dim rs As OleDb.OleDbDataReader = New OleDb.OleDbCommand(sqlstring, connbl).ExecuteReader
                Do While rs.Read

                    Dim rows As Integer = 0
                    ' invoiceNumber starts as the literal text null. It is spliced into the SQL
                    ' without quotes, so it stands for SQL NULL.
                    Dim invoiceNumber As String = "null"

                    ' A bracketed number in the transaction text is taken as the invoice number:
                    ' 'Payment [1042] x' gives 1042, the text between the first [ and the next ].
                    If Len(rs.Item("VerTrText")) > 0 Then
                        If InStr(rs.Item("VerTrText"), "[") > 0 Then            'Hur hanterar man om det inte är en fakturabokning? I så fall finns inte något faktunmummer...
                            invoiceNumber = Split(Split(rs.Item("VerTrText"), "[")(1), "]")(0)
                        End If
                    End If

                    Dim text As Object = rs.Item("VerTrText")
                    ' A blank transaction text falls back to the header text. If the header
                    ' contains Kundfaktura, its second space-separated word becomes the invoice
                    ' number, so 'Kundfaktura 77 x' gives 77.
                    If Trim(text) = "" Then
                        text = rs.Item("VerHuvText")
                        If InStr(rs.Item("VerHuvText"), "Kundfaktura") > 0 Then
                            invoiceNumber = Split(rs.Item("VerHuvText"), " ")(1)
                        End If
                    End If

                    'Only a whole number may be used as document number in the sql
                    Dim documentNo As Long
                    ' Only whole numbers survive: '1042' stays as it is, while '1042a' or 'A-12'
                    ' turn back into null. Either way the value can be written without quotes.
                    If invoiceNumber <> "null" Then
                        If Long.TryParse(invoiceNumber, documentNo) Then
                            invoiceNumber = documentNo.ToString()
                        Else
                            invoiceNumber = "null"
                        End If
                    End If

                    ' The exclusion is a substring test. With str_parameter2 '1000,2000', account
                    ' 2000 is skipped, and so is account 100, because '100' occurs inside the
                    ' text. An empty account string is contained in any text and is skipped too.
                    ' Skipped rows neither write nor stamp time_sync.
                    Dim kto As Object = toSQLstr(rs.Item("VerTrKto"))

                    If Not accNmbr.Contains(kto) Then

                        'make an update
                        If int_status <> 2 Then
                            ' inlineIf switches the match to "is null" when no document number was
                            ' found, because "= null" never matches in SQL. The key is document
                            ' number, origin (str_type), account, line and verification number
                            ' within the company. The project fields are updated but not matched.
                            rows = New SqlCommand("update imported_voucher set time_date = '" & toSQLstr(Left(rs.Item("Datum") & "", 50)) & "', " & _
                                "str_info = '" & toSQLstr(Left(text & "", 500)) & "', " & _
                                "dec_sum = '" & toSQLdec(rs.Item("sumbelopp")) & "', " & _
                                "int_project0 = '" & toSQLint(getProjectSegments(rs.Item("Pt"), 0)) & "', " & _
                                "int_project1 = '" & toSQLint(getProjectSegments(rs.Item("Pt"), 1)) & "', " & _
                                "int_project2 = '" & toSQLint(getProjectSegments(rs.Item("Pt"), 2)) & "', " & _
                                "str_project = '" & toSQLstr(rs.Item("Pt")) & "', " & _
                                "str_yearid = '" & "" & "', " & _
                                "int_deleted = '" & "0" & "' " & _
                                "where int_documentno " & inlineIf(invoiceNumber = "null", "is", "=") & " " & invoiceNumber & " " & _
                                "and str_type = '" & toSQLstr(Left(rs.Item("VerTrUrsprung") & "", 60)) & "' " & _
                                "and str_account_number = '" & toSQLstr(rs.Item("VerTrKto")) & "' " & _
                                "and int_row = " & toSQLint(rs.Item("VerTrLine")) & " " & _
                                "and int_company = " & rs1.Item("int_company") & " " & _
                                "and int_verification = '" & toSQLstr(rs.Item("VerTrVerNo")) & "' ", conn2).ExecuteNonQuery
                        End If

                        'compose an insert
                        If rows = 0 Then
                            ' str_yearid is always empty and int_deleted 0. The update resets the
                            ' same two fields, so a voucher row marked deleted becomes active
                            ' again when it reappears in the source.
                            Call New SqlCommand("insert into imported_voucher (int_documentno, str_type, int_company, time_date, " & _
                                "str_info, dec_sum, int_row, int_project0, int_project1, int_project2, str_project, str_yearid, " & _
                                            "str_account_number, int_deleted, int_verification) " & _
                                "values (" & invoiceNumber & ", " & _
                                "'" & toSQLstr(Left(rs.Item("VerTrUrsprung") & "", 60)) & "', " & _
                                rs1.Item("int_company") & ", " & _
                                "'" & toSQLstr(Left(rs.Item("Datum") & "", 50)) & "', " & _
                                "'" & toSQLstr(Left(text & "", 500)) & "', " & _
                                "'" & toSQLdec(rs.Item("sumbelopp")) & "', " & _
                                "" & toSQLint(rs.Item("VerTrLine")) & ", " & _
                                "" & toSQLint(getProjectSegments(rs.Item("Pt"), 0)) & ", " & _
                                "" & toSQLint(getProjectSegments(rs.Item("Pt"), 1)) & ", " & _
                                "" & toSQLint(getProjectSegments(rs.Item("Pt"), 2)) & ", " & _
                                "'" & toSQLstr(rs.Item("Pt")) & "', " & _
                                "'', " & _
                                "'" & toSQLstr(rs.Item("VerTrKto")) & "', " & _
                                "'0', " & _
                                toSQLint(rs.Item("VerTrVerNo")) & _
                                ")", conn2).ExecuteNonQuery()
                        End If

                        counter += 1

                        'Insert time sync
                        Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                            "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                    End If

                Loop
                rs.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLVoucher: " & ee.Message)
            End Try

            'External sync queue
        ElseIf rs1.Item("int_resourcetype") = 33 Then

            ' The queue branch runs only when externalSyncToProcessExists reports work for the
            ' company. Unlike the import branches, it has no Try around the query, so a failure
            ' there reaches the caller.
            Dim synck As Boolean = externalSyncToProcessExists(rs1.Item("int_company"))

            If synck Then

                ' Restricts the queue to object types 0 to 3, which Join renders as "in
                ' (0,1,2,3)".
                Dim objectTypeArray As New List(Of String) From {CStr(0),
                                                                 CStr(1),
                                                                 CStr(2), CStr(3)}


                ' Picks unfinished entries with a backoff keyed on int_attempts. An entry with 0
                ' attempts is taken at once; 1 attempt waits more than 600 seconds after
                ' time_executed, 2 waits 7200 and 3 waits 72000. Entries with four or more
                ' attempts are never picked. An entry with int_noretry set is taken only on its
                ' first attempt.
                Dim sql2 As String = "select *, (select str_name from salesman where salesman.id = int_salesman) as str_salesman" & _
                                    " from external_sync with (nolock) where time_completed is null and int_company = " & rs1.Item("int_company") & " " & _
                                        "and int_objecttype in (" & Join(objectTypeArray.ToArray(), ",") & ") " & _
                                        "and ( " & _
                                        "(isnull(int_attempts, 0) = 0) or " & _
                                        "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " & _
                                        "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " & _
                                        "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) " & _
                                         ") and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) " & _
                                        "order by int_company, id"


                ' query and rs2 are shared module variables. rs2 keeps conn2's reader open for the
                ' whole loop, so the per-entry updates below go through conn3.
                query = New SqlCommand(sql2, conn2)
                rs2 = query.ExecuteReader()

                Do While rs2.Read

                    ' The BL connection is opened again for every entry but closed only once,
                    ' after the loop.
                    openblconnection(connbl, rs1.Item("str_parameter1"))

                    ' id and int_attempts are module variables, set here before processEntryBL
                    ' runs.
                    id = rs2.Item("id")
                    int_attempts = rs2.Item("int_attempts")

                    log("Begin processing external_sync.id: " & id)

                    Try

                        ' The attempt is counted and time_executed stamped before processing. An
                        ' entry whose processing throws still moves up the backoff and is not
                        ' picked again until its wait has passed.
                        Dim sql As Object = "update external_sync set time_executed = getdate(), int_attempts = isnull(int_attempts, 0) + 1 where id = " & id

                        query = New SqlCommand(sql, conn3)
                        query.ExecuteNonQuery()

                        processEntryBL()

                        ' Runs only when processEntryBL returned normally. The configuration row
                        ' records the time and, in str_synckey, the id of the last entry
                        ' processed.
                        query = New SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = " & id & " where id = " & rs1.Item("id"), conn3)
                        query.ExecuteNonQuery()

                    Catch err As System.Threading.ThreadAbortException
                        'Prevents termination of the thread from being logged.
                        Exit Do
                    Catch excep As Exception
                        ' Any other exception is logged in full, and the loop moves on to the next
                        ' entry.
                        log(excep.ToString)
                    End Try

                Loop

                ' The BL connection is closed first, then the queue reader, which frees conn2
                ' again.
                closeblconnection(connbl)
                rs2.Close()
            End If


            'Melroro articles
        ElseIf rs1.Item("int_resourcetype") = 34 Then

            Try

                ' Writes straight into the article table, not an imported_ table, and has no
                ' resync delete. int_status plays no part in this branch.
                openblconnection(connbl, rs1.Item("str_parameter1"))

                Dim remarksFilter As Object = rs1.Item("str_parameter2")

                Dim counter As Integer = 0
                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Prod", connbl).ExecuteReader
                Do While rs3.Read
                    ' A product is taken when its Remarks contain str_parameter2 or when that
                    ' parameter is empty. Or evaluates both sides, and InStr with an empty search
                    ' text returns 1, so an empty filter lets every product through.
                    If InStr(rs3.Item("Remarks"), remarksFilter) > 0 Or remarksFilter = "" Then 'Filter by remarks.

                        ' The unit is read from Enhet, falling back to Enhet_Inpris when Enhet is
                        ' empty.
                        Dim articleUnit As Object = rs3.Item("Enhet")
                        If articleUnit = "" Then
                            articleUnit = rs3.Item("Enhet_Inpris")
                        End If

                        Dim unitno As Integer = 0
                        ' Units are values of the object property named article_unit, matched by
                        ' name. The reader is closed on both paths before conn2 runs its next
                        ' command.
                        rs2 = New SqlCommand("select int_no from object_value where int_property = " & _
                                             "(select id from object_property where str_name = 'article_unit') and str_name = '" & _
                                             toSQLstr(articleUnit) & "'", conn2).ExecuteReader
                        If rs2.Read Then
                            unitno = rs2.Item("int_no")
                            rs2.Close()
                        Else
                            ' A missing unit is added with the next free int_no under
                            ' article_unit. If the highest existing number is 7, the new unit gets
                            ' 8; if there are none, it gets 1. The unit is then read back by name,
                            ' and unitno stays 0 if that read finds nothing.
                            rs2.Close()

                            'add unit...

                            Call New SqlCommand("insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon) " & _
                                            "values ((select id from object_property where str_name = 'article_unit'), (select isnull(max(int_no), 0) + 1 from object_value where int_property = (select id from object_property where str_name = 'article_unit')), " & _
                                            "'" & toSQLstr(articleUnit) & "', " & _
                                            "'', " & _
                                            "0, " & _
                                            "'0,1', " & _
                                            "'', " & _
                                            "getdate(), " & _
                                            "''" & _
                                            ")", conn2).ExecuteNonQuery()

                            rs2 = New SqlCommand("select int_no from object_value where int_property = " & _
                                                 "(select id from object_property where str_name = 'article_unit') and str_name = '" & _
                                                 toSQLstr(articleUnit) & "'", conn2).ExecuteReader
                            If rs2.Read Then
                                unitno = rs2.Item("int_no")
                            End If
                            rs2.Close()
                        End If

                        ' The article is matched by str_no alone, cut to 50 characters, with no
                        ' company filter. Name and unit are refreshed on every run; the buy price
                        ' is written only when the article is inserted.
                        Dim rows As Integer = New SqlCommand("update article set str_name = '" & toSQLstr(Left(rs3.Item("Beskr") & "", 50)) & "', " & _
                            "int_unit = " & unitno & " " & _
                            "where str_no = '" & toSQLstr(Left(rs3.Item("ProdNr") & "", 50)) & "'", conn2).ExecuteNonQuery

                        Dim articleid As Integer = 0

                        ' rows > 0 means the article exists, and top 1 reads its id back.
                        ' Otherwise a new article is created below.
                        If rows > 0 Then

                            'Find id

                            rs2 = New SqlCommand("select top 1 id from article with(nolock) where str_no = '" & toSQLstr(Left(rs3.Item("ProdNr") & "", 50)) & "'", conn2).ExecuteReader
                            If rs2.Read Then
                                articleid = rs2.Item("id")
                            End If
                            rs2.Close()
                        Else

                            ' Category and type default to the meta_setting values, or to 0 when a
                            ' setting row is missing. A non-numeric setting value fails the
                            ' Integer conversion and ends the branch.
                            Dim defaultArticleCategory As Integer = 0
                            rs2 = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_category'", conn2).ExecuteReader
                            If rs2.Read Then
                                defaultArticleCategory = rs2.Item("str_value")
                            End If
                            rs2.Close()

                            Dim defaultArticleType As Integer = 0
                            rs2 = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_type'", conn2).ExecuteReader
                            If rs2.Read Then
                                defaultArticleType = rs2.Item("str_value")
                            End If
                            rs2.Close()

                            'Insert article and read its id in the same batch
                            rs2 = New SqlCommand("insert into article (str_no, str_name, int_unit, dec_pricebuy, dec_price, int_no, int_category, int_producttype, time_created, int_deleted, int_type, int_flags) " & _
                                "values (" & _
                                "'" & toSQLstr(Left(rs3.Item("ProdNr") & "", 50)) & "', " & _
                                "'" & toSQLstr(Left(rs3.Item("Beskr") & "", 50)) & "', " & _
                                "" & unitno & ", " & _
                                "'" & toSQLdec(rs3.Item("InPris")) & "', " & _
                                "0, 0, " & defaultArticleCategory & ", 2, getdate(), 0, " & defaultArticleType & ", 0" & _
                                ")" & _
                                "; select scope_identity()", conn2).ExecuteReader
                            ' scope_identity, run in the same batch, returns the id of the article
                            ' just inserted. dec_price, int_no and int_flags start at 0, and
                            ' int_producttype at 2.
                            If rs2.Read Then
                                articleid = rs2.Item(0)
                            End If
                            rs2.Close()

                        End If

                        ' Links the company's product number, cut to 16 characters as in the
                        ' article import branch, to the local article id. The link is added only
                        ' when this exact company, number and id combination is missing, so reruns
                        ' do not duplicate links.
                        If articleid > 0 Then
                            'Check if imported article link exist
                            rs2 = New SqlCommand("select top 1 id from article_imported_link with(nolock) where int_company = " & rs1.Item("int_company") & " and str_imported_articleno = '" & _
                                toSQLstr(Left(rs3.Item("ProdNr") & "", 16)) & "' and int_article = " & toSQLint(articleid), conn2).ExecuteReader()
                            Dim linkExists = rs2.Read()
                            rs2.Close()

                            If Not linkExists Then
                                'add article link
                                Call New SqlCommand("insert into article_imported_link (int_company, str_imported_articleno, int_article) " & _
                                    "values (" & rs1.Item("int_company") & ", " & _
                                    "'" & toSQLstr(Left(rs3.Item("ProdNr") & "", 16)) & "', " & _
                                    toSQLint(articleid) & _
                                    ")", conn2).ExecuteNonQuery()
                            End If
                        End If


                        counter += 1

                        'Insert time sync
                        Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                            "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                    End If
                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLMelroroArticle: " & ee.Message)
            End Try

            'Melroro contacts
        ElseIf rs1.Item("int_resourcetype") = 35 Then

            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_contact where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0
                ' Each KundAdr row is a contact of a customer. The key is the numeric contact Id
                ' plus KundId, cut to 16 characters, within the company.
                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from KundAdr", connbl).ExecuteReader
                Do While rs3.Read


                    Dim rows As Integer = 0
                    If int_status <> 2 Then
                        ' str_telephone2 and str_notes are cleared on every update, and the insert
                        ' writes them empty, so values set elsewhere do not survive a sync.
                        rows = New SqlCommand("update imported_contact set str_name = '" & toSQLstr(Left(rs3.Item("YourRef") & "", 50)) & "', " & _
                            "str_telephone = '" & toSQLstr(Left(rs3.Item("Telephone") & "", 20)) & "', " & _
                            "str_telephone2 = '', " & _
                            "str_mobilephone ='" & toSQLstr(Left(rs3.Item("Mobil") & "", 20)) & "', " & _
                            "str_email = '" & toSQLstr(Left(rs3.Item("Email") & "", 70)) & "', " & _
                            "str_notes = '' " & _
                            "where int_contactid = " & toSQLint(rs3.Item("Id")) & " " & _
                            "and str_customer_number = '" & toSQLstr(Left(rs3.Item("KundId") & "", 16)) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If
                    If rows = 0 Then
                        'add contact 
                        Call New SqlCommand("insert into imported_contact (int_company, int_contactid, str_customer_number, " & _
                            "str_name, str_telephone, str_telephone2, str_mobilephone, " & _
                            "str_email, str_notes" & _
                            ") values (" & _
                            rs1.Item("int_company") & ", " & _
                            toSQLint(rs3.Item("Id")) & ", " & _
                            "'" & toSQLstr(Left(rs3.Item("KundId") & "", 16)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("YourRef") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("Telephone") & "", 20)) & "', " & _
                            "'', " & _
                            "'" & toSQLstr(Left(rs3.Item("Mobil") & "", 20)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("Email") & "", 70)) & "', " & _
                            "''" & _
                            ")", conn2).ExecuteNonQuery()
                    End If

                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLContacts: " & ee.Message)
            End Try

            'Melroro suppliers
        ElseIf rs1.Item("int_resourcetype") = 36 Then

            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_supplier where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Lev", connbl).ExecuteReader
                Do While rs3.Read


                    Dim rows As Integer = 0
                    Dim eu As Object = rs3.Item("EUid")

                    ' An EUid starting with SE, in any case, loses two leading and two trailing
                    ' characters: 'SE1234567890XY' gives '1234567890'. An EUid of exactly 'SE'
                    ' asks Mid for a negative length, which throws and ends the supplier branch.
                    ' Any other EUid is kept as is, and both paths are then cut to 14 characters.
                    If Left(UCase(eu), 2) = "SE" Then
                        eu = Mid(eu, 3, Len(eu) - 4)
                    End If

                    If int_status <> 2 Then
                        ' Telefax goes to str_telephone2, and KostKonto, cut to 6 characters, goes
                        ' to str_preacct. The key is the supplier Id, cut to 16 characters, within
                        ' the company.
                        rows = New SqlCommand("update imported_supplier set str_organisation_number = '" & toSQLstr(Left(eu & "", 14)) & "', " & _
                            "str_bgiro = '" & toSQLstr(Left(rs3.Item("Bg") & "", 34)) & "', " & _
                            "str_pgiro = '" & toSQLstr(Left(rs3.Item("Pg") & "", 13)) & "', " & _
                            "str_telephone = '" & toSQLstr(Left(rs3.Item("Telephone") & "", 20)) & "', " & _
                            "str_telephone2 = '" & toSQLstr(Left(rs3.Item("Telefax") & "", 20)) & "', " & _
                            "str_name = '" & toSQLstr(Left(rs3.Item("Name") & "", 50)) & "', " & _
                            "str_preacct = '" & toSQLstr(Left(rs3.Item("KostKonto") & "", 6)) & "', " & _
                            "str_our_customer_number = '" & toSQLstr(Left(rs3.Item("CustIdAtLev") & "", 20)) & "', " & _
                            "str_code_of_terms_of_payment = '" & toSQLstr(Left(rs3.Item("BetVillkor") & "", 50)) & "' " & _
                            "where str_number = '" & toSQLstr(Left(rs3.Item("Id") & "", 16)) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If
                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_supplier (str_number, str_organisation_number, str_bgiro, " & _
                            "str_pgiro, str_telephone, str_telephone2, str_name, " & _
                            "str_our_customer_number, str_preacct, str_code_of_terms_of_payment, int_company) " & _
                            "values (" & _
                            "'" & toSQLstr(Left(rs3.Item("Id") & "", 16)) & "', " & _
                            "'" & toSQLstr(Left(eu & "", 14)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("Bg") & "", 34)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("Pg") & "", 13)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("Telephone") & "", 20)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("Telefax") & "", 20)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("Name") & "", 50)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("CustIdAtLev") & "", 20)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("KostKonto") & "", 6)) & "', " & _
                            "'" & toSQLstr(Left(rs3.Item("BetVillkor") & "", 50)) & "', " & _
                            "" & rs1.Item("int_company") & _
                            ")", conn2).ExecuteNonQuery()

                    End If
                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()

                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLSuppliers: " & ee.Message)
            End Try

            'Melroro ProfitCentres
        ElseIf rs1.Item("int_resourcetype") = 37 Then

            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_profitcentre where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                ' Kst rows land in imported_profitcentre keyed by str_code, cut to 6 characters.
                ' The cost object branch writes Kb into the same table with the same key, so a
                ' code present in both ends up named by whichever branch ran last. Either branch's
                ' resync delete clears rows from both sources.
                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Kst", connbl).ExecuteReader
                Do While rs3.Read


                    Dim rows As Integer = 0

                    If int_status <> 2 Then
                        rows = New SqlCommand("update imported_profitcentre set str_name = '" & toSQLstr(Left(rs3.Item("Name") & "", 255)) & "' " & _
                            "where str_code = '" & toSQLstr(Left(rs3.Item("Id") & "", 6)) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_profitcentre (str_code, str_name, int_company) " & _
                            "values ('" & toSQLstr(Left(rs3.Item("Id") & "", 6)) & "', '" & toSQLstr(Left(rs3.Item("Name") & "", 255)) & "', " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                    End If
                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLProfitCentres: " & ee.Message)
            End Try

            'Cost objects
        ElseIf rs1.Item("int_resourcetype") = 102 Then

            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_profitcentre where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                ' Same target table, key and truncations as the profit centre branch; only the
                ' source table differs.
                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Kb", connbl).ExecuteReader
                Do While rs3.Read


                    Dim rows As Integer = 0

                    If int_status <> 2 Then
                        rows = New SqlCommand("update imported_profitcentre set str_name = '" & toSQLstr(Left(rs3.Item("Name") & "", 255)) & "' " & _
                            "where str_code = '" & toSQLstr(Left(rs3.Item("Id") & "", 6)) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_profitcentre (str_code, str_name, int_company) " & _
                            "values ('" & toSQLstr(Left(rs3.Item("Id") & "", 6)) & "', '" & toSQLstr(Left(rs3.Item("Name") & "", 255)) & "', " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                    End If
                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLCostobject: " & ee.Message)
            End Try

            'Accounts
        ElseIf rs1.Item("int_resourcetype") = 38 Then

            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_account where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Konto", connbl).ExecuteReader
                Do While rs3.Read


                    Dim rows As Integer = 0

                    If int_status <> 2 Then
                        ' Every account is marked as allowing both projects and profit centres,
                        ' and names are cut to 59 characters.
                        rows = New SqlCommand("update imported_account set str_text = '" & toSQLstr(Left(rs3.Item("Name") & "", 59)) & "', " & _
                            "int_projectallowed = 1, int_profitcentreallowed = 1 " & _
                            "where str_number = '" & toSQLstr(Left(rs3.Item("Id") & "", 6)) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_account (str_number, str_text, int_projectallowed, int_profitcentreallowed, int_company) " & _
                            "values ('" & toSQLstr(Left(rs3.Item("Id") & "", 6)) & "', '" & toSQLstr(Left(rs3.Item("Name") & "", 59)) & "', 1, 1, " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                    End If
                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLAccounts: " & ee.Message)
            End Try

            'Currencies
        ElseIf rs1.Item("int_resourcetype") = 39 Then

            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_currency where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from Valuta", connbl).ExecuteReader
                Do While rs3.Read


                    Dim rows As Integer = 0

                    If int_status <> 2 Then
                        ' The update sets str_code to its own value, so it changes nothing. It
                        ' serves only to report whether the currency already exists, and 0 rows
                        ' leads to the insert.
                        rows = New SqlCommand("update imported_currency set str_code = '" & toSQLstr(Left(rs3.Item("Id") & "", 4)) & "' " & _
                            "where str_code = '" & toSQLstr(Left(rs3.Item("Id") & "", 4)) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_currency (str_code, int_company) " & _
                            "values ('" & toSQLstr(Left(rs3.Item("Id") & "", 4)) & "', " & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                    End If
                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLCurrencies: " & ee.Message)
            End Try


            'Projects
        ElseIf rs1.Item("int_resourcetype") = 40 Then

            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_project where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                ' Joins projects to their customer. The aliases give the project's Ansvarig,
                ' Remarks, Id and Name their own names, because Kund has a Name column of its own.
                ' The statement is logged before it runs.
                Dim strSelect As String = "select *, Pt.Ansvarig as Ansv, Pt.Remarks as Remarks, Pt.Id as PtId, Pt.Name as PtName, Kund.Name as KundName from Pt left join Kund on Pt.KundId = Kund.Id"
                log("sqlSelectString: " & strSelect)

                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand(strSelect, connbl).ExecuteReader
                Do While rs3.Read
                    ' Each field becomes an escaped, truncated string up front, with DBNull giving
                    ' an empty string. IIf evaluates both branches, so the conversion also runs
                    ' for DBNull values; appending an empty string turns the DBNull into text
                    ' first. The responsible person is escaped and cut later, where it is used.
                    Dim respOfPrj As String = IIf(IsDBNull(rs3.Item("Ansv")), "", rs3.Item("Ansv"))
                    Dim dateOfBeginning As String = IIf(IsDBNull(rs3.Item("StartDatum")), "", toSQLstr(Left(rs3.Item("StartDatum") & "", 20)))
                    Dim dateOfEnd As String = IIf(IsDBNull(rs3.Item("SlutDatum")), "", toSQLstr(Left(rs3.Item("SlutDatum") & "", 20)))
                    Dim projID As String = IIf(IsDBNull(rs3.Item("PtId")), "", toSQLstr(Left(rs3.Item("PtId") & "", 10)))
                    Dim projName As String = IIf(IsDBNull(rs3.Item("PtName")), "", toSQLstr(Left(rs3.Item("PtName") & "", 50)))
                    Dim custId As String = IIf(IsDBNull(rs3.Item("KundId")), "", toSQLstr(Left(rs3.Item("KundId") & "", 16)))
                    Dim custName As String = IIf(IsDBNull(rs3.Item("KundName")), "", toSQLstr(Left(rs3.Item("KundName") & "", 50)))
                    Dim contactPerson As String = IIf(IsDBNull(rs3.Item("Kontaktperson")), "", toSQLstr(Left(rs3.Item("Kontaktperson") & "", 20)))
                    Dim telephone As String = IIf(IsDBNull(rs3.Item("Telephone")), "", toSQLstr(Left(rs3.Item("Telephone") & "", 20)))
                    Dim fax As String = IIf(IsDBNull(rs3.Item("Telefax")), "", toSQLstr(Left(rs3.Item("Telefax") & "", 20)))
                    Dim note1 As String = IIf(IsDBNull(rs3.Item("Remarks")), "", toSQLstr(Left(rs3.Item("Remarks") & "", 60)))


                    Dim rows As Integer = 0

                    If int_status <> 2 Then
                        ' Both the end date and the closure date take SlutDatum, and int_closed is
                        ' always 0. Order numbers, workplace notes, notes 2 to 4 and the chart
                        ' type are cleared. The key is the project id, cut to 10 characters,
                        ' within the company.
                        rows = New SqlCommand("update imported_project set str_name = '" & projName & "', " & _
                            "str_date_of_beginning = '" & dateOfBeginning & "', " & _
                            "str_date_of_end = '" & dateOfEnd & "', " & _
                            "str_date_of_closure = '" & dateOfEnd & "', " & _
                            "str_responsible_of_project = '" & toSQLstr(Left(respOfPrj, 20)) & "', " & _
                            "str_customer_number = '" & custId & "', " & _
                            "str_customer_name = '" & custName & "', " & _
                            "str_our_order_number = '', " & _
                            "str_customer_order_number = '', " & _
                            "str_customer_reference_name = '" & contactPerson & "', " & _
                            "str_telephone = '" & telephone & "', " & _
                            "str_fax = '" & fax & "', " & _
                            "str_note_about_workplace = '', " & _
                            "str_note_about_workplace2 = '', " & _
                            "str_note1 = '" & note1 & "', " & _
                            "str_note2 = '', " & _
                            "str_note3 = '', " & _
                            "str_note4 = '', " & _
                            "str_chart_of_accounts_type = '', " & _
                            "int_closed = 0 " & _
                            "where str_code_of_project = '" & projID & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        ' Mirrors the update column for column, so a project inserted on one run
                        ' holds exactly what the next run's update would set.
                        Call New SqlCommand("insert into imported_project (str_code_of_project, str_name, str_date_of_beginning, " & _
                            "str_date_of_end, str_date_of_closure, str_responsible_of_project, " & _
                            "str_customer_number, str_customer_name, str_our_order_number, " & _
                            "str_customer_order_number, str_customer_reference_name, str_telephone, " & _
                            "str_fax, str_note_about_workplace, str_note_about_workplace2, " & _
                            "str_note1, str_note2, str_note3, str_note4, str_chart_of_accounts_type, int_closed" & _
                            ", int_company" & _
                            ") values (" & _
                            "'" & projID & "', " & _
                            "'" & projName & "', " & _
                            "'" & dateOfBeginning & "', " & _
                            "'" & dateOfEnd & "', " & _
                            "'" & dateOfEnd & "', " & _
                            "'" & toSQLstr(Left(respOfPrj, 20)) & "', " & _
                            "'" & custId & "', " & _
                            "'" & custName & "', " & _
                            "'', " & _
                            "'', " & _
                            "'" & contactPerson & "', " & _
                            "'" & telephone & "', " & _
                            "'" & fax & "', " & _
                            "'', " & _
                            "'', " & _
                            "'" & note1 & "', " & _
                            "'', " & _
                            "'', " & _
                            "'', " & _
                            "'', " & _
                            "0, " & _
                            "" & rs1.Item("int_company") & _
                            ")", conn2).ExecuteNonQuery()
                    End If
                    counter += 1

                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLProjects: " & ee.Message)
            End Try


        ElseIf rs1.Item("int_resourcetype") = 41 Then
            Try

                openblconnection(connbl, rs1.Item("str_parameter1"))

                If int_status = 2 Then
                    Dim cmd As New SqlCommand("delete from imported_discount where isnull(int_nodelete, 0) = 0 and int_company = " & rs1.Item("int_company"), conn2)
                    cmd.ExecuteNonQuery()
                End If

                Dim counter As Integer = 0

                ' KundRabatt rows become discount rows keyed by customer id (50 characters) and
                ' article id (20 characters) within the company. The fixed price, percentage and
                ' TG are copied as decimals. The price branch reads the same source table to work
                ' out per-customer prices.
                Dim rs3 As OleDb.OleDbDataReader = New OleDb.OleDbCommand("select * from KundRabatt", connbl).ExecuteReader
                Do While rs3.Read

                    Dim rows As Integer = 0

                    If int_status <> 2 Then
                        rows = New SqlCommand("update imported_discount set dec_price = '" & toSQLdec(rs3.Item("Pris")) & "', " & _
                            "dec_discount = '" & toSQLdec(rs3.Item("Rabatt")) & "', " & _
                            "dec_coverage = '" & toSQLdec(rs3.Item("TG")) & "' " & _
                            "where str_customer_no = '" & toSQLstr(Left(rs3.Item("KundId") & "", 50)) & "' " & _
                            "and str_article_no = '" & toSQLstr(Left(rs3.Item("Id") & "", 20)) & "' " & _
                            "and int_company = " & rs1.Item("int_company"), conn2).ExecuteNonQuery
                    End If

                    If rows = 0 Then
                        Call New SqlCommand("insert into imported_discount (str_customer_no, str_article_no, dec_price, dec_discount, dec_coverage, int_company) " & _
                                "values ('" & toSQLstr(Left(rs3.Item("KundId") & "", 50)) & "', " & _
                                "'" & toSQLstr(Left(rs3.Item("Id") & "", 20)) & "', " & _
                                "'" & toSQLdec(rs3.Item("Pris")) & "', " & _
                                "'" & toSQLdec(rs3.Item("Rabatt")) & "', " & _
                                "'" & toSQLdec(rs3.Item("TG")) & "', " & _
                                "" & rs1.Item("int_company") & ")", conn2).ExecuteNonQuery()
                    End If

                    counter += 1
                    'Insert time sync
                    Call New SqlCommand("update external_sync_config set time_sync = getdate() " & _
                        "where id = " & rs1.Item("id"), conn3).ExecuteNonQuery()
                Loop
                rs3.Close()

                closeblconnection(connbl)
            Catch ee As Exception
                log("Error externalSyncImportBLDiscounts: " & ee.Message)
            End Try

        End If


    End Sub

End Module
