Imports System.Data.SqlClient
Imports FortnoxAPILibrary
Imports FortnoxAPILibrary.Connectors
Imports AlvoRix

Partial Module MelroroFortnox3

    Private Sub InvokeFortnox3SuppliersImport(syncConfig As JalraTor.external_sync_config)

        ' Credentials are set first, so every request made through the connector created below
        ' uses this sync configuration.
        SetConnectionCredentials(syncConfig)
        Dim int_status = rs1("int_status")
        ' A status of 2 means a full sync: the modified-since filter is left off, and the update
        ' step further down is skipped, so each supplier goes straight to the insert.
        Dim fullSync As Boolean = int_status = 2
        ' The returned time is used only as the modified-since cutoff for the supplier search when
        ' this is not a full sync.
        Dim LastModified As DateTime = initSync(fullSync, "imported_supplier")
        Dim fetchFailed As Boolean = False

        ' The connector does two jobs: it pages through supplier summaries with Find, and it loads
        ' each full record with Get.
        Dim SCon As SupplierConnector = New SupplierConnector()

        SCon.RequestXml = True
        SCon.ResponseXml = True

        ' Sorting affects paging, this is default
        SCon.SortBy = Sort.By.Supplier.SupplierNumber
        ' A fixed ascending order by supplier number keeps the page boundaries consistent while
        ' the pages are requested one by one.
        SCon.SortOrder = Sort.Order.Ascending

        'only get modified suppliers since last time
        If Not fullSync Then SCon.LastModified = LastModified

        Dim response As FortnoxAPILibrary.Suppliers

        ' Pages are numbered from 1; the loop condition at the bottom compares this counter
        ' against the page total the API reports.
        Dim thisPage As Integer = 1
        Dim countQty As Integer = 0
        Do
            ' The do-while loop runs at least once. With TotalPages = 3, pages 1, 2 and 3 are
            ' fetched, and the loop stops when the counter reaches 4.
            SCon.Page = thisPage

            ' Perform the request
            response = SCon.Find()

            ' Check for API Errors
            If SCon.HasError Then

                log("ERROR externalSyncImportFortnox3Suppliers: " + SCon.Error.Message)
                ' A failed page request ends the whole import at once, so the remaining pages are
                ' not fetched and the sync time is not touched.
                Exit Sub

            End If

            ' optional:  display total number of records to process
            Dim realCount As Integer = response.TotalResources

            ' The page holds only summaries, so each supplier costs one more Get call to load the
            ' fields written below.
            For Each SubSupplier As SupplierSubset In response.SupplierSubset

                Dim supplier As Supplier = SCon.Get(SubSupplier.SupplierNumber)

                ' Check for API Errors
                If SCon.HasError Then
                    log(String.Format("Fortnox Error on supplier import: {0} supplieritem: {1}", SCon.Error.Message, SubSupplier.SupplierNumber.ToString()))
                    ' Once set, this flag stays true for the rest of the run, so no later supplier
                    ' can move the sync time forward again.
                    fetchFailed = True
                    MelroroSyncHandler.ClearSyncTime(syncConfig)
                    Continue For
                End If

                Dim sql As String = ""
                ' The row count starts at zero for each supplier; it stays zero in full-sync mode,
                ' which sends control to the insert.
                Dim updatedRows As Integer = 0

                'edit
                If int_status <> 2 Then
                    ' Each value is cut with Left to a fixed length before being written. The row
                    ' is matched on supplier number and company, and an Active value of "true"
                    ' stores 0 in int_inactive while anything else stores 1.
                    sql = "update imported_supplier set " &
                        "str_organisation_number = '" & toSQLstr(Left(supplier.OrganisationNumber, 14)) & "', " & _
                        "str_bgiro = '" & toSQLstr(Left(supplier.BG, 34)) & "', " & _
                        "str_pgiro = '" & toSQLstr(Left(supplier.PG, 13)) & "', " & _
                        "str_telephone = '" & toSQLstr(Left(supplier.Phone1, 255)) & "', " & _
                        "str_telephone2 = '" & toSQLstr(Left(supplier.Phone2, 255)) & "', " & _
                        "str_name = '" & toSQLstr(Left(supplier.Name, 50)) & "', " & _
                        "str_our_customer_number = '" & toSQLstr(Left(supplier.OurCustomerNumber, 20)) & "', " & _
                        "str_mailing_address = '" & toSQLstr(Left(supplier.Address1, 35)) & "', " & _
                        "str_mailing_address2 = '" & toSQLstr(Left(supplier.Address2, 35)) & "', " & _
                        "str_zipcode = '" & toSQLstr(Left(supplier.ZipCode, 12)) & "', " & _
                        "str_city = '" & toSQLstr(Left(supplier.City, 24)) & "', " & _
                        "str_code_of_terms_of_payment = '" & toSQLstr(Left(supplier.TermsOfPayment, 8)) & "', " & _
                        "int_ocr_supplier = '" & "" & "', " & _
                        "str_document = '" & "" & "', " & _
                        "str_www = '" & toSQLstr(Left(supplier.WWW, 160)) & "', " & _
                        "str_email = '" & toSQLstr(Left(supplier.Email, 70)) & "', " & _
                        "str_preacct = '" & toSQLstr(Left(supplier.PreDefinedAccount, 6)) & "', " & _
                        "int_inactive = " & IIf(supplier.Active = "true", 0, 1) & " " & _
                        "where str_number = '" & toSQLstr(Left(supplier.SupplierNumber, 16)) & "' " & _
                        "and int_company = '" & toSQLint(rs1("int_company")) & "'"

                    query = New SqlCommand(sql, conn2)
                    updatedRows = query.ExecuteNonQuery()
                End If

                'if update did not work, try to insert instead
                If updatedRows = 0 Then

                    ' The insert runs when the update touched no row (a supplier new to this
                    ' company) or when the update was skipped in full-sync mode. It uses the same
                    ' truncation lengths as the update.
                    sql = "insert into imported_supplier (str_number, str_organisation_number, str_bgiro, str_pgiro, " & _
                        "str_telephone, str_telephone2, str_name, str_our_customer_number, str_mailing_address, " & _
                        "str_mailing_address2, str_zipcode, str_city, str_code_of_terms_of_payment, int_ocr_supplier, " & _
                        "str_document, str_www, str_email, int_company, str_preacct, int_inactive) " & _
                        "values ('" & toSQLstr(Left(supplier.SupplierNumber, 16)) & "', '" & toSQLstr(Left(supplier.OrganisationNumber, 14)) & "', '" & toSQLstr(Left(supplier.BG, 34)) & "', '" & toSQLstr(Left(supplier.PG, 13)) & "', '" &
                        toSQLstr(Left(supplier.Phone1, 255)) & "', '" & toSQLstr(Left(supplier.Phone2, 255)) & "', '" & toSQLstr(Left(supplier.Name, 50)) & "', '" & toSQLstr(Left(supplier.OurCustomerNumber, 20)) & "', '" & toSQLstr(Left(supplier.Address1, 35)) & "', '" &
                        toSQLstr(Left(supplier.Address2, 35)) & "', '" & toSQLstr(Left(supplier.ZipCode, 12)) & "', '" & toSQLstr(Left(supplier.City, 24)) & "', '" & toSQLstr(Left(supplier.TermsOfPayment, 8)) & "', '" & "" & "', '" &
                        "" & "', '" & toSQLstr(Left(supplier.WWW, 160)) & "', '" & toSQLstr(Left(supplier.Email, 70)) & "', '" & rs1("int_company") & "', '" & toSQLstr(Left(supplier.PreDefinedAccount, 6)) & "', " & IIf(supplier.Active = "true", 0, 1) & ")"

                    query = New SqlCommand(sql, conn2)
                    updatedRows = query.ExecuteNonQuery()
                End If

                ' More than one affected row means several rows share this supplier number and
                ' company; the sync still goes on, only a warning is logged.
                If updatedRows > 1 Then
                    log("WARNING! externalSyncImportFortnox3Suppliers: updatedRows = " & updatedRows & " on " & sql)
                End If

                countQty += 1

                ' update sync time for every row
                If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)


            Next

            ' Fetch next page result
            thisPage += 1


        Loop While thisPage <= toSQLint(response.TotalPages)

    End Sub

End Module
