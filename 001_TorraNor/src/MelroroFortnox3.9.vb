' Imports supplier invoices and price lists from Fortnox into local tables. Both routines run the
' same sequence. They set the connection credentials, use the int_status value to decide whether
' to filter by last-modified time, and page through Find results. They then fetch each listed item
' in full with Get and write it with an update-then-insert pattern. They share module-level state
' (rs1, conn2, query) and report to MelroroSyncHandler: the sync time is saved after each fetched
' item until a fetch fails, which clears it and blocks later saves in that run.
Imports System.ServiceModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ExcelLibrary
Imports FortnoxAPILibrary
Imports FortnoxAPILibrary.Connectors
Imports JalraTor
Imports AlvoRix
Imports Melroro.cw1
Imports Melroro.cw16
Imports FortnoxAPILibrary.Sort
Imports OfficeOpenXml
Imports Melroro.vs
Imports Melroro.vs.Data
Imports JalraTor.clsGASHelpers
Imports JalraTor.clsGAS

Partial Module MelroroFortnox3


    ''' <summary>
    ''' Fetches supplier invoices page by page and, for each one not cancelled, writes one
    ''' imported_supplierinvoice row per distinct project code on its rows. Each row holds that
    ''' project's row sum next to the invoice-level amount and total with VAT. Rows are keyed by
    ''' document number, company and the three project segments.
    ''' </summary>
    Private Sub InvokeFortnox3SupplierinvoiceImport(syncConfig As external_sync_config)

        ' Fortnox 3
        SetConnectionCredentials(syncConfig)

        ' A status of 2 sets UpdateOnly, which here turns off both the LastModified filter and the
        ' update step below, so every project sum then goes straight to INSERT.
        Dim UpdateOnly As Boolean = rs1("int_status") = 2
        ' The value from initSync is only used as the LastModified filter when UpdateOnly is
        ' False.
        Dim lastModified As DateTime = initSync(UpdateOnly, "imported_supplierinvoice")
        ' Once set, this stays True for the rest of the run and blocks every later UpdateSyncTime
        ' call, even for invoices fetched successfully afterwards.
        Dim fetchFailed As Boolean = False

        Dim c As New SupplierInvoiceConnector

        If UpdateOnly = False Then
            c.LastModified = lastModified
        End If

        c.RequestXml = True
        c.ResponseXml = True

        Dim currentPage As Integer = 0
        Dim resultSet As FortnoxAPILibrary.SupplierInvoices
        Dim importCount As Integer = 0

        ' Pages are counted from 1: the counter rises before each request, and the loop stops when
        ' it reaches TotalPages from the latest response. A Find error ends the whole import,
        ' leaving rows already written in place.
        Do
            currentPage += 1

            c.Page = currentPage

            resultSet = c.Find()

            If c.HasError Then
                log("ERROR externalSyncImportFortnox3Supplierinvoice: " & c.Error.Message)
                Return
            End If

            Dim totalInvoiceCount As Integer = resultSet.TotalResources

            For Each supplierInvoiceSubset In resultSet.SupplierInvoiceSubset

                ' The page lists only subsets, so each invoice is fetched in full to get its rows.
                ' If that fetch fails, only this invoice is skipped, and the sync time is emptied
                ' and no longer saved, so the next run fetches it again.
                Dim supplierInvoice As FortnoxAPILibrary.SupplierInvoice = c.Get(supplierInvoiceSubset.GivenNumber)

                If c.HasError Then
                    log(String.Format("Fortnox Error on supplierinvoice import: {0}", c.Error.Message))
                    fetchFailed = True
                    MelroroSyncHandler.ClearSyncTime(syncConfig)
                    Continue For
                Else

                    ' The dot in each amount string is swapped for a comma before CDbl, so parsing
                    ' depends on a current culture that uses a comma as decimal separator.
                    ' Example: Total "1000.00" and VAT "250.00" give 1000 and 250, so the total
                    ' with VAT stored in dec_invoice_total is 1250.
                    Dim SupplierinvoiceAmount As Double = CDbl(Replace(supplierInvoice.Total, ".", ","))
                    Dim SupplierinvoiceVatSum As Double = CDbl(Replace(supplierInvoice.VAT, ".", ","))
                    Dim SupplierinvoiceTotalWVat As Double = SupplierinvoiceAmount + SupplierinvoiceVatSum

                    ' Only invoices whose Cancelled value converts to 0 are written. Cancelled
                    ' ones write nothing but are still counted and still advance the sync time.
                    Select Case CInt(toSQLint(supplierInvoice.Cancelled))

                        Case 0 ' is not cancelled
                            ' Sums row totals per project code and leaves out rows with an empty
                            ' project. Example: rows P1 "100.50", P1 "20" and one row with no
                            ' project give {P1: 120.50}, so a single database row for P1. An
                            ' invoice whose rows all lack a project writes nothing.
                            Dim project_sums As New Dictionary(Of String, Decimal)
                            For Each row In supplierInvoice.SupplierInvoiceRows
                                If row.Project <> "" Then
                                    Dim project As String = row.Project
                                    Dim projectCost As Decimal = CDec(Replace(row.Total, ".", ","))
                                    If Not project_sums.ContainsKey(project) Then
                                        project_sums.Add(project, projectCost)
                                    Else
                                        project_sums(project) += projectCost
                                    End If
                                End If
                            Next

                            For Each item In project_sums
                                Dim rowsUpdated As Integer = 0

                                ' The project code is split by getProjectSegments into three parts
                                ' that, together with the document number and company, identify
                                ' the target row.
                                Dim project0 = getProjectSegments(item.Key, 0)
                                Dim project1 = getProjectSegments(item.Key, 1)
                                Dim project2 = getProjectSegments(item.Key, 2)

                                Dim sum = item.Value

                                Dim supplierinvoicedate = supplierInvoice.InvoiceDate
                                Dim suppliername = supplierInvoice.SupplierName
                                ' Credit invoices are tagged "K", all others "F".
                                Dim supplierinvoicetype As String = IIf(supplierInvoice.Credit, "K", "F")
                                Dim supplierinvoiceno = supplierInvoice.InvoiceNumber
                                Dim documentno = supplierInvoice.GivenNumber

                                Dim sqlCommand As String = ""

                                ' The update runs first. It does not touch str_project, so a
                                ' matched row keeps the full project code it was inserted with.
                                If UpdateOnly = False Then
                                    sqlCommand = "update imported_supplierinvoice set time_supplierinvoicedate = @supplierinvoicedate, str_suppliername = @suppliername, str_supplierinvoicetype = @supplierinvoicetype, dec_sum = @sum, " &
                                    "dec_total = @total, " &
                                        "str_supplierinvoiceno = @supplierinvoiceno, " &
                                        "dec_invoice_total = @invoice_total " &
                                    "where int_documentno = @documentno " &
                                    "and int_company = @company " &
                                    "and int_project0 = @project0 " &
                                    "and int_project1 = @project1 " &
                                    "and int_project2 = @project2 "
                                    query = New SqlClient.SqlCommand(sqlCommand, conn2)
                                    ' Appending an empty string turns Nothing into an empty string
                                    ' before Left cuts the text to the column lengths of 20, 50
                                    ' and 10 characters.
                                    query.Parameters.AddWithValue("@supplierinvoicedate", Left(supplierinvoicedate & "", 20))
                                    query.Parameters.AddWithValue("@suppliername", Left(suppliername & "", 50))
                                    query.Parameters.AddWithValue("@supplierinvoicetype", Left(supplierinvoicetype & "", 10))
                                    query.Parameters.AddWithValue("@sum", toSQLdec(sum))
                                    query.Parameters.AddWithValue("@total", toSQLdec(SupplierinvoiceAmount))
                                    query.Parameters.AddWithValue("@supplierinvoiceno", Left(supplierinvoiceno & "", 50))
                                    query.Parameters.AddWithValue("@invoice_total", toSQLdec(SupplierinvoiceTotalWVat))
                                    query.Parameters.AddWithValue("@documentno", toSQLint(documentno))
                                    query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                                    query.Parameters.AddWithValue("@project0", project0 & "")
                                    query.Parameters.AddWithValue("@project1", project1 & "")
                                    query.Parameters.AddWithValue("@project2", project2 & "")
                                    rowsUpdated = query.ExecuteNonQuery
                                End If

                                ' The insert runs when the update matched nothing or was skipped,
                                ' so a project sum seen for the first time creates its row here.
                                If rowsUpdated = 0 Then
                                    sqlCommand = "INSERT INTO imported_supplierinvoice (int_documentno, time_supplierinvoicedate, str_suppliername, str_supplierinvoicetype, dec_sum, dec_total, dec_invoice_total, str_supplierinvoiceno, int_company, int_project0, int_project1, int_project2, str_project) values (@documentno, @supplierinvoicedate, @suppliername, @supplierinvoicetype, @sum, @total, @invoice_total, @supplierinvoiceno, @company, @project0, @project1, @project2, @project)"
                                    query = New SqlClient.SqlCommand(sqlCommand, conn2)
                                    query.Parameters.AddWithValue("@documentno", toSQLint(documentno))
                                    query.Parameters.AddWithValue("@supplierinvoicedate", Left(supplierinvoicedate & "", 20))
                                    query.Parameters.AddWithValue("@suppliername", Left(suppliername & "", 50))
                                    query.Parameters.AddWithValue("@supplierinvoicetype", Left(supplierinvoicetype & "", 10))
                                    query.Parameters.AddWithValue("@sum", toSQLdec(sum))
                                    query.Parameters.AddWithValue("@total", toSQLdec(SupplierinvoiceAmount))
                                    query.Parameters.AddWithValue("@invoice_total", toSQLdec(SupplierinvoiceTotalWVat))
                                    query.Parameters.AddWithValue("@supplierinvoiceno", Left(supplierinvoiceno & "", 50))
                                    query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                                    query.Parameters.AddWithValue("@project", item.Key & "")
                                    query.Parameters.AddWithValue("@project0", project0 & "")
                                    query.Parameters.AddWithValue("@project1", project1 & "")
                                    query.Parameters.AddWithValue("@project2", project2 & "")
                                    rowsUpdated = query.ExecuteNonQuery
                                End If

                                ' More than one affected row means several rows share the same key
                                ' columns; every one of them has already been overwritten, and
                                ' this is only logged.
                                If rowsUpdated > 1 Then
                                    log("WARNING! externalSyncImportFortnox3Supplierinvoice: updatedRows = " & rowsUpdated & " on " & sqlCommand)
                                End If

                            Next

                    End Select

                    ' Counts every invoice fetched without error, including cancelled ones.
                    importCount += 1

                    ' Saving after each invoice keeps progress up to the last one written if the
                    ' run stops early, but only while no fetch in this run has failed.
                    If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)

                End If

            Next

        Loop While currentPage < toSQLint(resultSet.TotalPages)

    End Sub

    ''' <summary>
    ''' Runs the same paging and fetch flow as the supplier invoice import, but writes one
    ''' imported_pricelist row per price list, keyed by code and company, with the description
    ''' stored as its name.
    ''' </summary>
    Private Sub InvokeFortnox3PriceListImport(syncConfig As external_sync_config)

        ' Fortnox 3
        SetConnectionCredentials(syncConfig)

        ' As above, a status of 2 means no LastModified filter and insert-only writes.
        Dim UpdateOnly As Boolean = rs1("int_status") = 2
        Dim lastModified As DateTime = initSync(UpdateOnly, "imported_pricelist")
        Dim fetchFailed As Boolean = False

        Dim c As New PriceListConnector

        If UpdateOnly = False Then
            c.LastModified = lastModified
        End If

        c.RequestXml = True
        c.ResponseXml = True

        Dim currentPage As Integer = 0
        Dim resultSet As PriceLists
        Dim importCount As Integer = 0

        Do
            currentPage += 1

            c.Page = currentPage

            resultSet = c.Find()

            If c.HasError Then
                log("ERROR externalSyncImportFortnox3Pricelist: " & c.Error.Message)
                Return
            End If

            Dim totalSupplierCount As Integer = resultSet.TotalResources

            For Each priceListSubset In resultSet.PriceListSubset

                ' Each price list is fetched in full by its code. A failed fetch skips only that
                ' list and clears the sync time, as in the supplier invoice import.
                Dim priceList As PriceList = c.Get(priceListSubset.Code)

                If c.HasError Then
                    log(String.Format("Fortnox Error on price list import: {0}", c.Error.Message))
                    fetchFailed = True
                    MelroroSyncHandler.ClearSyncTime(syncConfig)
                    Continue For
                Else

                    Dim rowsUpdated As Integer = 0

                    Dim sqlCommand As String = ""

                    ' The update matches on code and company and refreshes only the name. Codes
                    ' are cut to 50 characters in both statements, so two codes sharing their
                    ' first 50 characters map to the same row.
                    If UpdateOnly = False Then
                        sqlCommand = "update imported_pricelist set str_name = @name where str_no = @no and int_company = @company"
                        Dim updateQuery As New SqlClient.SqlCommand(sqlCommand, conn2)
                        updateQuery.Parameters.AddWithValue("@name", Left(priceList.Description & "", 50))
                        updateQuery.Parameters.AddWithValue("@no", Left(priceList.Code & "", 50))
                        ' The company is passed as text here but through toSQLint in the insert
                        ' below.
                        updateQuery.Parameters.AddWithValue("@company", rs1("int_company") & "")
                        rowsUpdated = updateQuery.ExecuteNonQuery()
                    End If

                    ' Inserts when the update matched nothing or was skipped because UpdateOnly is
                    ' set.
                    If rowsUpdated = 0 Then
                        sqlCommand = "INSERT INTO imported_pricelist (str_no, str_name, int_company) values (@no, @name, @company)"
                        Dim insertQuery As New SqlClient.SqlCommand(sqlCommand, conn2)
                        insertQuery.Parameters.AddWithValue("@no", Left(priceList.Code & "", 50))
                        insertQuery.Parameters.AddWithValue("@name", Left(priceList.Description & "", 50))
                        insertQuery.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                        rowsUpdated = insertQuery.ExecuteNonQuery()
                    End If

                    ' Several matching rows mean duplicates of code and company already exist; all
                    ' were renamed, and this is only logged.
                    If rowsUpdated > 1 Then
                        log("WARNING! externalSyncImportFortnox3Pricelist: updatedRows = " & rowsUpdated & " on " & sqlCommand)
                    End If

                    importCount += 1

                    ' As in the supplier invoice import, the sync time advances per price list
                    ' only while no fetch in this run has failed.
                    If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)

                End If

            Next

        Loop While currentPage < toSQLint(resultSet.TotalPages)

    End Sub

End Module
