Imports System.Data.SqlClient
Imports System.IO
Imports FortnoxAPILibrary
Imports FortnoxAPILibrary.Connectors

Partial Module MelroroFortnox3

    Private Sub InvokeFortnox3CustomerImport(ByVal syncConfig As JalraTor.external_sync_config)
        SetConnectionCredentials(syncConfig)
        ' A company status of 2 selects a full import, and any other value selects an incremental
        ' one. The value is read from the current row of MelroroCommon.rs1, which must already be
        ' positioned on this sync configuration's company.
        Dim full As Boolean = MelroroCommon.rs1("int_status") = 2
        Dim since As Date = initSync(full, "imported_customer")
        ' Stays True for the rest of the run once any customer Get reports an API error. From then
        ' on, the sync time is no longer advanced for later customers.
        Dim fetchFailed As Boolean = False

        Dim connector As New CustomerConnector
        ' In incremental mode, only customers modified since the previous sync are listed. A full
        ' import leaves the filter unset and lists everything.
        If Not full Then connector.LastModified = since
        connector.RequestXml = True
        connector.ResponseXml = True
        ' Sorting by customer number in ascending order keeps the page contents in a stable order
        ' while the loop walks page after page.
        connector.SortBy = FortnoxAPILibrary.Sort.By.Customer.CUSTOMERNUMBER
        connector.SortOrder = FortnoxAPILibrary.Sort.Order.ASCENDING

        Dim intPage As Integer = 1
        Dim foundCustomers As Customers
        Dim intCustNo As Integer = 0
        ' This is a Do…Loop While, so page 1 is always requested, even when TotalPages comes back
        ' as 0.
        Do
            connector.Page = intPage
            Try
                ' The list call returns only subsets with a customer number. Each full customer
                ' record is fetched separately below.
                foundCustomers = connector.Find()
            Catch ex As IOException
                ' An IOException aborts the whole import without clearing the sync time. Other
                ' exception types from Find are not caught here and leave this method.
                MelroroCommon.log(ex.Message)
                Exit Sub
            End Try

            ' An API error on the page listing also ends the import at once, and pages already
            ' processed stay written.
            If connector.HasError Then
                MelroroCommon.log("ERROR externalSyncImportFortnox3Customer: " & connector.Error.Message)
                Exit Sub
            End If

            Dim intTotal As Integer = foundCustomers.TotalResources
            ' The retry counter is shared by every customer on the page, so it is reset after each
            ' customer at the end of its retry loop.
            Dim intGetTries As Integer = 0
            For Each subsetItem As CustomerSubset In foundCustomers.CustomerSubset

                ' Sometimes the Fortnox API fails, so if it does, run it again
                Dim fortnoxCustomer As FortnoxAPILibrary.Customer = Nothing
                Dim booCustomerImportSuccess As Boolean = False
                ' Get is retried only when it throws. On the sixth exception (intGetTries = 6 >
                ' 5), the loop exits with fortnoxCustomer still Nothing, and the failure is
                ' logged.
                Do While Not booCustomerImportSuccess
                    Try
                        fortnoxCustomer = connector.Get(subsetItem.CustomerNumber)
                        If connector.HasError Then
                            MelroroCommon.log(String.Format("{0}", connector.Error.Message))
                            intGetTries = 0
                            fetchFailed = True
                            MelroroSyncHandler.ClearSyncTime(syncConfig)
                            ' This skips straight to the next customer, bypassing the database
                            ' write and UpdateSyncTime. ClearSyncTime runs once for each customer
                            ' that reports an error.
                            Continue For
                        End If
                        booCustomerImportSuccess = True
                    Catch ex As System.Exception
                        booCustomerImportSuccess = False
                        intGetTries = intGetTries + 1
                        If intGetTries > 5 Then
                            booCustomerImportSuccess = True
                            MelroroCommon.log("ERROR: Exceded the number of tries getting customer " & subsetItem.CustomerNumber)
                            MelroroCommon.log("With exception message: " + ex.Message)
                        End If
                    End Try
                Loop
                intGetTries = 0

                Dim intBuildingService As Integer = 0
                ' A customer on Swedish reversed VAT is stored with int_buildservice = 1. All
                ' other VAT types are stored as 0.
                If fortnoxCustomer IsNot Nothing AndAlso fortnoxCustomer.VATType = Connectors.CustomerConnector.VATType.SEREVERSEDVAT Then
                    intBuildingService = 1
                End If
                Dim cmd As SqlCommand
                Dim intUpdated As Integer = 0
                If Not fortnoxCustomer Is Nothing Then
                    Dim sql As String = ""
                    ' A full import skips the UPDATE entirely. With intUpdated still 0, every
                    ' customer goes straight to the INSERT below. In incremental mode, the row is
                    ' matched on customer number and company. Each text is cut to a column width
                    ' with Left, for example a 20-character organisation number is stored as its
                    ' first 15 characters.
                    If Not full Then
                        sql = "update imported_customer " &
                              "set str_corporateno = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.OrganisationNumber, 15))) & "', " &
                              "str_assigner = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Name, 50))) & "', " &
                              "str_invoice_name = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.YourReference, 100))) & "', " & ' contact person
                              "str_invoice_address1 = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Address1, 50))) & "', " &
                              "str_invoice_address2 = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Address2, 50))) & "', " &
                              "str_invoice_postcode = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.ZipCode, 20))) & "', " &
                              "str_invoice_city = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.City, 50))) & "', " &
                              "str_invoice_phone = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Phone1, 50))) & "', " &
                              "str_pricelist = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.PriceList, 50))) & "', " & ' sista pris från faktura
                              "str_invoice_fax = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Fax, 50))) & "', " &
                              "str_invoice_mobile = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Phone2, 50))) & "', " &
                              "str_invoice_email = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.EmailInvoice, 80))) & "', " &
                              "str_paycond = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.TermsOfPayment, 50))) & "', " &
                              "int_buildservice = " & "'" & MelroroCommon.toSQLint(intBuildingService) & "', " &
                              "int_inactive = " & IIf(fortnoxCustomer.Active = "true", 0, 1) & " " & ' negerat eftersom Active = true = aktiv
                              "where str_no = " & "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.CustomerNumber, 50))) & "' " &
                              "and int_company = " & "'" & MelroroCommon.toSQLint(MelroroCommon.rs1("int_company")) & "'"

                        cmd = New SqlCommand(sql, MelroroCommon.conn2)
                        ' ExecuteNonQuery returns the number of matched rows. That count decides
                        ' below whether an insert is needed.
                        intUpdated = cmd.ExecuteNonQuery
                    End If
                    ' No matching row, or a full import, leads to an insert. This makes the step
                    ' an update-or-insert keyed on str_no and int_company.
                    If intUpdated = 0 Then
                        ' The VALUES list must follow the column list position by position.
                        ' str_paycond comes last in both, unlike in the UPDATE. Active "true"
                        ' becomes 0, and any other string becomes 1.
                        sql = "INSERT INTO imported_customer (int_company, str_no, str_corporateno, str_assigner, str_invoice_name, str_invoice_address1, str_invoice_address2, str_invoice_postcode, str_invoice_city, str_invoice_phone, str_pricelist, str_invoice_fax, str_invoice_mobile, str_invoice_email, int_buildservice, int_inactive, str_paycond) values (" &
                            "'" & MelroroCommon.toSQLint(MelroroCommon.rs1("int_company")) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.CustomerNumber, 50))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.OrganisationNumber, 15))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Name, 50))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.YourReference, 100))) & "', " & ' contact person
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Address1, 50))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Address2, 50))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.ZipCode, 20))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.City, 50))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Phone1, 50))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.PriceList, 50))) & "', " & 'last price on invoice
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Fax, 50))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.Phone2, 50))) & "', " &
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.EmailInvoice, 80))) & "', " &
                            "'" & MelroroCommon.toSQLint(intBuildingService) & "', " &
                            IIf(fortnoxCustomer.Active = "true", 0, 1) & ", " & 'negated because fortnox Active = true => active
                            "'" & CStr(MelroroCommon.toSQLstr(Left(fortnoxCustomer.TermsOfPayment, 50))) & "')" 'paycondition
                        cmd = New SqlCommand(sql, MelroroCommon.conn2)
                        intUpdated = cmd.ExecuteNonQuery
                    End If
                    ' More than one updated row means duplicate customer numbers exist for the
                    ' company. All of them were overwritten, and only a warning is logged.
                    If intUpdated > 1 Then
                        MelroroCommon.log("WARNING! externalSyncImportFortnox3Customer: updatedRows = " & intUpdated & " on " & sql)
                    End If
                End If

                intCustNo += 1
                ' The sync time advances after each customer, including customers whose fetch
                ' exhausted its retries, but only until an API error has set fetchFailed.
                If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)
            Next
            ' For example, with TotalPages = 3, the loop requests pages 1, 2 and 3, then stops
            ' when intPage reaches 4.
            intPage += 1
        Loop While intPage <= MelroroCommon.toSQLint(foundCustomers.TotalPages)
    End Sub


End Module
