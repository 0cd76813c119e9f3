' Imports vouchers and prices from the Fortnox API into the local tables imported_voucher and
' imported_price, and records progress on the external_sync_config row for the current
' configuration. Both import routines follow the same path: set connection credentials, read the
' mode from rs1("int_status"), get a time anchor from initSync, then page through Fortnox results
' 500 at a time and fetch each item in full before writing it. When int_status is 2, no
' LastModified filter is sent and the SQL update step is skipped, so every item is inserted.
' Otherwise only items changed since the anchor are requested, and each is first updated by key
' and inserted only when no stored row matched. The shared rs1 record, the conn2 connection and
' the query variable carry state between calls.
Option Explicit On

Imports FortnoxAPILibrary
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports JalraTor
Imports System.Text.RegularExpressions
Imports System.Web.Util

Partial Module MelroroFortnox3

    ''' <summary>
    ''' Walks every financial year, then every page of vouchers in that year, then every row of each
    ''' voucher, and writes one imported_voucher record per row that carries a project code. Errors
    ''' in one year are logged and the next year is still processed.
    ''' </summary>
    Private Sub InvokeFortnox3VoucherImport(syncConfig As external_sync_config)

        ' Called before any connector is created, so every Fortnox request below comes after it.
        SetConnectionCredentials(syncConfig)

        ' Check modifiedfilter in config since Fortnox return all vouchers - even old ones
        Dim strModifiedFilter As Boolean = (rs1("int_status") = 2)

        ' Get the set up projectSegments from the fortnox3-systemcompany
        Dim segmentNameList As String() = Split(rs1("str_parameter3"), ",")

        ' The anchor is used only as the LastModified filter, and only when int_status is not 2.
        Dim timeDateAnchor As DateTime = initSync(strModifiedFilter, "imported_voucher")

        'Get all financial years
        Dim financialYearConnector As New Connectors.FinancialYearConnector()
        financialYearConnector.RequestXml = True
        financialYearConnector.ResponseXml = True
        financialYearConnector.SortBy = Sort.By.FinancialYear.Id
        ' IIf returns Object, which is converted to the connector's SortOrder. In status 2 the
        ' years come newest first; otherwise they come oldest first.
        financialYearConnector.SortOrder = IIf(strModifiedFilter, SqlClient.SortOrder.Descending, SqlClient.SortOrder.Ascending)

        ' If the year list cannot be read, the import ends before anything is written or any
        ' progress is updated.
        Dim financialYears As FinancialYears = financialYearConnector.Find()
        If (financialYearConnector.HasError) Then
            log("ERROR externalSyncImportFortnox3Voucher: " & financialYearConnector.Error.Message)
            Exit Sub
        End If

        Dim intFinancialYearCounter As Integer = 0
        Dim i As Integer = 0

        'Loops thru all years
        For Each financialYear In financialYears.FinancialYearSubset
            intFinancialYearCounter += 1
            ' The Try wraps one whole year, so an exception logs and moves to the next year. Rows
            ' already written for the failed year stay in the table.
            Try
                Dim voucherConnector As New FortnoxAPILibrary.Connectors.VoucherConnector
                If (Not strModifiedFilter) Then voucherConnector.LastModified = timeDateAnchor

                voucherConnector.FinancialYearID = financialYear.Id

                ' Get all vouchers - multiple pages
                Dim intPageNumber As Integer = 1
                ' The counter is reset for each year, so int_processed_units starts again from 1
                ' in every year and is never a running total across years.
                Dim intProcessedVoucherCounter As Integer = 0
                Dim vouchers As Vouchers

                ' Post-tested loop: the first page is always requested. With TotalPages = 3, pages
                ' 1, 2 and 3 are fetched and the loop ends when intPageNumber becomes 4.
                Do

                    ' Set limit (max 500) and page to where we update.
                    voucherConnector.Limit = 500
                    voucherConnector.Page = intPageNumber

                    vouchers = voucherConnector.Find()
                    If (voucherConnector.HasError) Then
                        log("ERROR externalSyncImportFortnox3Voucher: Error code " & voucherConnector.Error.Code & ", Error " & voucherConnector.Error.[Error] & ", Message " & voucherConnector.Error.Message)
                        log("voucherConnector: " & voucherConnector.ToString())
                        ' Leaving the loop on an error skips the remaining pages of this year
                        ' only. The next financial year is still imported.
                        Exit Do
                    End If

                    ' TotalResources is kept as a string and converted with toSQLint when it is
                    ' written as int_total_units below.
                    Dim MaxTotalVouchersAvailable As String = vouchers.TotalResources

                    'Får en summarisk lista av nya vouchers.
                    For Each voucherSummaries As VoucherSubset In vouchers.VoucherSubset
                        i = 0

                        'Hämtar info om varje voucher
                        Dim insertVoucher As FortnoxAPILibrary.Voucher = voucherConnector.Get(voucherSummaries.VoucherSeries, voucherSummaries.VoucherNumber)

                        ' A failed fetch is logged and the voucher is skipped. It is not counted
                        ' in int_processed_units.
                        If (voucherConnector.HasError) Then
                            log(String.Format("Fortnox Error on voucher import with VoucherSeries = {0}, VoucherNumber = {1} and Error message: {2}", voucherSummaries.VoucherSeries, voucherSummaries.VoucherNumber, voucherConnector.Error.Message))
                        Else
                            ' A voucher that comes back as Nothing writes no rows but is still
                            ' counted as processed below.
                            If Not insertVoucher Is Nothing Then

                                'Hämtar information om fakturan.
                                Dim transactionType As String = "" 'Transaktionstyp, ARInvoice eller APInvoice
                                Dim documentNumber As String = "" 'Fakturanummer
                                Dim currentYearID As String = insertVoucher.Year 'Bokföringsår (se Fortnox)
                                Dim postingTransactionNumber As String = insertVoucher.VoucherNumber 'Bokföringsnummer (se Fortnox)
                                documentNumber = insertVoucher.ReferenceNumber
                                ' Only the reference types INVOICE and SUPPLIERINVOICE set a type
                                ' ("F" or "L"). Any other reference type leaves the type empty
                                ' unless the row-text fallback below finds a number.
                                If insertVoucher.ReferenceType = "INVOICE" Then
                                    transactionType = "F"
                                ElseIf insertVoucher.ReferenceType = "SUPPLIERINVOICE" Then
                                    transactionType = "L"
                                End If
                                Dim strPostingTransactionDate As String = insertVoucher.TransactionDate
                                Dim rowNumber As Integer = 0

                                ' Iterate through the connectors row objects
                                For Each vouchersRow In insertVoucher.VoucherRows
                                    i += 1

                                    ' Check if we should process project codes or skip this row.
                                    If Not (vouchersRow.Project = "0" Or vouchersRow.Project = "" Or segmentNameList.Contains(vouchersRow.Account)) Then

                                        ' rowNumber counts only kept rows, so int_row is the
                                        ' position among project rows, not among all voucher rows.
                                        ' The update key depends on this numbering staying the
                                        ' same between runs.
                                        rowNumber += 1
                                        ' Attach the info to tmp variables
                                        Dim transactionInfo As String = vouchersRow.Description & " " & vouchersRow.TransactionInformation
                                        Dim amount As Double = 0
                                        '=== Getting the total amount. 
                                        If vouchersRow.Debit = "0" Then
                                            amount = -1 * Replace(vouchersRow.Credit, ".", ",")
                                        Else
                                            amount = Replace(vouchersRow.Debit, ".", ",")
                                        End If

                                        '=== Slice and retrieve the projectstring
                                        Dim int_project0 = getProjectSegments(vouchersRow.Project, 0)
                                        Dim int_project1 = getProjectSegments(vouchersRow.Project, 1)
                                        Dim int_project2 = getProjectSegments(vouchersRow.Project, 2)

                                        '=== Get account from voucherrows
                                        Dim strAccountNumber As String = vouchersRow.Account

                                        '=== Check if row is deleted
                                        Dim int_deleted As Integer = 0

                                        ' A removed row is still written, with int_deleted = 1 and
                                        ' a sum of 0, so a stored row for it is zeroed rather than
                                        ' dropped.
                                        If vouchersRow.Removed = "true" Then
                                            int_deleted = 1
                                            amount = 0
                                        End If

                                        '=== Only needed when the voucher has no reference number.
                                        If insertVoucher.ReferenceNumber = "" Then

                                            'Get Reference number since it is not available in the main vouchers object
                                            Dim strSearch1 As String = "Faktnr: (\d+)"
                                            Dim strSearch2 As String = "LevFktnr: (\d+)"

                                            Dim m1, m2 As System.Text.RegularExpressions.Match

                                            m1 = System.Text.RegularExpressions.Regex.Match(transactionInfo, strSearch1)

                                            m2 = System.Text.RegularExpressions.Regex.Match(transactionInfo, strSearch2)

                                            ' transactionType and documentNumber belong to the
                                            ' voucher, not the row. A match on one row carries
                                            ' over to later rows that have no match. For example,
                                            ' row 1 holding "Faktnr: 1001" makes the next
                                            ' unmatched row F/1001 too. Rows before the first
                                            ' match keep the empty values.
                                            If m1.Success Then
                                                transactionType = "F"
                                                documentNumber = m1.Groups(1).Value
                                            End If

                                            If m2.Success Then
                                                transactionType = "L"
                                                documentNumber = m2.Groups(1).Value
                                            End If
                                        End If
                                        '=== Update voucherrows
                                        Dim noRowsUpdated As Integer = 0
                                        Dim sql As String = ""
                                        ' Only in filtered mode is an existing record looked up.
                                        ' The key combines document number, kept-row position,
                                        ' type, voucher number, company, account and year, so a
                                        ' change in any of these leads to an insert instead.
                                        If (Not strModifiedFilter) Then

                                            sql = "update imported_voucher set " &
                                                "time_date = @time_date, " &
                                                "str_info = @str_info, " &
                                                "dec_sum = @dec_sum, " &
                                            "int_project0 = @int_project0, " &
                                            "int_project1 = @int_project1, " &
                                            "int_project2 = @int_project2, " &
                                            "str_project = @str_project, " &
                                            "int_deleted = @int_deleted " &
                                        "where int_documentno = @int_documentno " &
                                        "and int_row = @int_row " &
                                        "and str_type = @str_type " &
                                        "and int_verification = @int_verification " &
                                        "and int_company = @int_company " &
                                        "and str_account_number = @str_account_number " &
                                        "and str_yearid = @str_yearid"

                                            query = New SqlClient.SqlCommand(sql, conn2)
                                            query.Parameters.AddWithValue("@time_date", SqlTextValue(strPostingTransactionDate, 50))
                                            query.Parameters.AddWithValue("@str_info", SqlTextValue(transactionInfo, 500))
                                            query.Parameters.AddWithValue("@dec_sum", toSQLdec(amount))
                                            query.Parameters.AddWithValue("@int_project0", SqlTextValue(int_project0))
                                            query.Parameters.AddWithValue("@int_project1", SqlTextValue(int_project1))
                                            query.Parameters.AddWithValue("@int_project2", SqlTextValue(int_project2))
                                            query.Parameters.AddWithValue("@str_project", SqlTextValue(vouchersRow.Project))
                                            query.Parameters.AddWithValue("@int_deleted", int_deleted)
                                            query.Parameters.AddWithValue("@int_documentno", toSQLint(documentNumber))
                                            query.Parameters.AddWithValue("@int_row", toSQLint(rowNumber))
                                            query.Parameters.AddWithValue("@str_type", SqlTextValue(transactionType, 60))
                                            query.Parameters.AddWithValue("@int_verification", SqlTextValue(postingTransactionNumber))
                                            query.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
                                            query.Parameters.AddWithValue("@str_account_number", SqlTextValue(strAccountNumber))
                                            query.Parameters.AddWithValue("@str_yearid", SqlTextValue(currentYearID))
                                            noRowsUpdated = query.ExecuteNonQuery()
                                        End If
                                        '=== Insert a new voucherRow if no rows were updated.
                                        If noRowsUpdated = 0 Then
                                            'INSERT a new row
                                            sql = "INSERT INTO imported_voucher (int_documentno, str_type, int_company, time_date, str_info, dec_sum, int_row, int_project0, int_project1, int_project2, str_project, str_account_number, str_yearid, int_deleted, int_verification) " &
                                                "values (@int_documentno, " &
                                                "@str_type, " &
                                                "@int_company, " &
                                                "@time_date, " &
                                                "@str_info, " &
                                                "@dec_sum, " &
                                                "@int_row, " &
                                                "@int_project0, " &
                                                "@int_project1, " &
                                                "@int_project2, " &
                                                "@str_project, " &
                                                "@str_account_number, " &
                                                "@str_yearid, " &
                                                "@int_deleted, " &
                                                "@int_verification)"

                                            query = New SqlClient.SqlCommand(sql, conn2)
                                            query.Parameters.AddWithValue("@int_documentno", toSQLint(documentNumber))
                                            query.Parameters.AddWithValue("@str_type", SqlTextValue(transactionType, 60))
                                            query.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
                                            query.Parameters.AddWithValue("@time_date", SqlTextValue(strPostingTransactionDate, 50))
                                            query.Parameters.AddWithValue("@str_info", SqlTextValue(transactionInfo, 500))
                                            query.Parameters.AddWithValue("@dec_sum", toSQLdec(amount))
                                            query.Parameters.AddWithValue("@int_row", toSQLint(rowNumber))
                                            query.Parameters.AddWithValue("@int_project0", SqlTextValue(int_project0))
                                            query.Parameters.AddWithValue("@int_project1", SqlTextValue(int_project1))
                                            query.Parameters.AddWithValue("@int_project2", SqlTextValue(int_project2))
                                            query.Parameters.AddWithValue("@str_project", SqlTextValue(vouchersRow.Project))
                                            query.Parameters.AddWithValue("@str_account_number", SqlTextValue(strAccountNumber))
                                            query.Parameters.AddWithValue("@str_yearid", SqlTextValue(currentYearID))
                                            query.Parameters.AddWithValue("@int_deleted", int_deleted)
                                            query.Parameters.AddWithValue("@int_verification", SqlTextValue(postingTransactionNumber))
                                            noRowsUpdated = query.ExecuteNonQuery()
                                        End If

                                        ' A count above 1 can only come from the update, and means
                                        ' the key matched several stored rows, all of which
                                        ' received the same values.
                                        If noRowsUpdated > 1 Then
                                            log("WARNING! externalSyncImportFortnox3Voucher: updatedRows = " & noRowsUpdated & " on " & sql)
                                        End If
                                        ' time_sync is refreshed after every written row, so it
                                        ' advances during long runs and not only when the run
                                        ' ends.
                                        query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate() where id = " & toSQLint(rs1("id")), conn2)
                                        query.ExecuteNonQuery()

                                    End If
                                Next

                            End If

                            ' Progress is written after each fetched voucher. With 1200 vouchers
                            ' in a year, after the 501st one int_processed_units is 501 and
                            ' int_total_units is 1200.
                            intProcessedVoucherCounter += 1
                            query = New SqlClient.SqlCommand("update external_sync_config set time_sync = getdate(), int_total_units = " & toSQLint(MaxTotalVouchersAvailable) & ", int_processed_units = " & intProcessedVoucherCounter & "  where id = " & rs1("id"), conn2)
                            query.ExecuteNonQuery()
                        End If
                    Next

                    intPageNumber += 1

                Loop While (intPageNumber <= toSQLint(vouchers.TotalPages))

            Catch ex As Exception
                ' The null-conditional operator keeps logging from failing when there is no inner
                ' exception.
                log(String.Format("Error on importing vouchers {0} - {1} - {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace))

            End Try

        Next

    End Sub

    ''' <summary>
    ''' Pages through all Fortnox prices sorted by article number, fetches each price in full and
    ''' upserts it into imported_price keyed by article number, price list and company, using the
    ''' same status-2 mode switch as the voucher import.
    ''' </summary>
    Private Sub InvokeFortnox3PriceImport(syncConfig As external_sync_config)

        SetConnectionCredentials(syncConfig)

        ' Check modifiedfilter in config since Fortnox return all vouchers - even old ones
        Dim strModifiedFilter As Boolean = (rs1("int_status") = 2)

        Dim timeDateAnchor As DateTime = initSync(strModifiedFilter, "imported_price")

        Dim priceConnector As New FortnoxAPILibrary.Connectors.PriceConnector

        ' As with vouchers, LastModified is set only when int_status is not 2. In status 2 every
        ' price is fetched.
        If (Not strModifiedFilter) Then priceConnector.LastModified = timeDateAnchor
        priceConnector.RequestXml = True
        priceConnector.ResponseXml = True

        Dim priceItems As FortnoxAPILibrary.Prices
        Dim pg As Integer = 1
        Dim lm As Integer = 500
        Dim errorCount As Integer = 0

        Do
            priceConnector.Page = pg
            priceConnector.Limit = lm
            priceConnector.SortBy = FortnoxAPILibrary.Sort.By.Price.ArticleNumber
            priceConnector.SortOrder = Sort.Order.ascending

            ' Only IO and web exceptions from Find are caught, and both end the whole price
            ' import. Any other exception leaves this method.
            Try
                priceItems = priceConnector.Find()
            Catch ex As System.IO.IOException
                log(ex.Message)
                Exit Do
            Catch notify As System.Net.WebException
                log(notify.Message)
                Exit Do
            End Try

            ' An API error on a page stops all remaining pages. Prices already written stay.
            If (priceConnector.HasError) Then
                log("ERROR externalSyncImportFortnox3Price: " & priceConnector.[Error].Message)
                Exit Do
            End If

            Dim MaxTotalVouchersAvailable As String = priceItems.TotalResources

            For Each priceItemSummary As FortnoxAPILibrary.PriceSubset In priceItems.PriceSubset

                ' Get the entire entity price object from its ArticleNumber
                Dim priceItem As FortnoxAPILibrary.Price
                Try
                    ' The literal "0" is passed as the third argument rather than the summary's
                    ' FromQuantity. Every summary row therefore resolves to that price list and
                    ' article with "0".
                    priceItem = priceConnector.Get(priceItemSummary.PriceList, priceItemSummary.ArticleNumber, "0")
                Catch ex As Exception
                    log("ERROR externalSyncImportFortnox3Price: " & ex.Message)
                    log("priceItem: ArticleNumber: " & priceItemSummary.ArticleNumber & ", FromQuantity: " & priceItemSummary.FromQuantity & ", Price: " & priceItemSummary.Price & ", PriceList: " & priceItemSummary.PriceList & ", url: " & priceItemSummary.url)
                    errorCount += 1
                    Continue For
                End Try

                ' A Fortnox error reported on the connector skips this article without writing
                ' anything.
                If (priceConnector.HasError) Then
                    If (priceConnector.HasError) Then
                        log(String.Format("Fortnox Error on price import: {0}", priceConnector.Error.Message))
                    Else
                        errorCount += 1
                    End If
                Else

                    Dim updatedRows As Integer = 0
                    Dim sql As String = ""

                    ' In filtered mode an existing price is updated first. In status 2 this is
                    ' skipped and the insert below always runs.
                    If (Not strModifiedFilter) Then
                        ' Update record

                        sql = "update imported_price set " &
                              "dec_price = @dec_price " &
                              "where str_no = @str_no " &
                              "and str_pricelist = @str_pricelist " &
                              "and int_company = @int_company"

                        query = New SqlClient.SqlCommand(sql, conn2)
                        query.Parameters.AddWithValue("@dec_price", Left(toSQLdec(priceItem.PriceValue), 20))
                        query.Parameters.AddWithValue("@str_no", SqlTextValue(priceItem.ArticleNumber, 20))
                        query.Parameters.AddWithValue("@str_pricelist", SqlTextValue(priceItem.PriceList, 20))
                        query.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
                        updatedRows = query.ExecuteNonQuery()

                    End If

                    ' No matching row, or status 2, means a new imported_price record is inserted.
                    If (updatedRows = 0) Then

                        'No record updates - new record then
                        sql = "INSERT INTO imported_price (str_pricelist, str_no, dec_price, int_company) " &
                              "values (@str_pricelist, " &
                              "@str_no, " &
                              "@dec_price, " &
                              "@int_company)"

                        query = New SqlClient.SqlCommand(sql, conn2)
                        query.Parameters.AddWithValue("@str_pricelist", SqlTextValue(priceItem.PriceList, 20))
                        query.Parameters.AddWithValue("@str_no", SqlTextValue(priceItem.ArticleNumber, 20))
                        query.Parameters.AddWithValue("@dec_price", toSQLdec(priceItem.PriceValue))
                        query.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
                        updatedRows = query.ExecuteNonQuery()

                    End If

                    ' More than one updated row means the article, price list and company
                    ' combination is stored more than once, and all copies received the new price.
                    If updatedRows > 1 Then
                        log("WARNING! externalSyncImportFortnox3Price: updatedRows = " & updatedRows & " on " & sql)
                    End If

                    errorCount += 1
                    ' The sync time is refreshed after every saved price, so progress is visible
                    ' during long runs.
                    MelroroSyncHandler.UpdateSyncTime(syncConfig)
                End If
            Next

            ' Same post-tested paging as vouchers: the first page is always read, and a page error
            ' exits before this check is reached.
            pg += 1

        Loop While pg <= toSQLint(priceItems.TotalPages)

    End Sub

    ''' <summary>
    ''' Turns any value into a string parameter: Nothing becomes "", anything else goes through
    ''' CStr. When maxLength is above 0 the text is cut to that length, so "ABCDEFG" with 3 gives
    ''' "ABC". The default of 0 keeps the full text.
    ''' </summary>
    Private Function SqlTextValue(value As Object, Optional maxLength As Integer = 0) As String
        Dim text As String = If(value Is Nothing, "", CStr(value))
        If maxLength > 0 Then text = Left(text, maxLength)
        Return text
    End Function

End Module
