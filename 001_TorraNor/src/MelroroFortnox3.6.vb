' Imports Fortnox projects, currencies, accounts and cost centres into the local imported_project,
' imported_currency, imported_account and imported_profitcentre tables for the company in
' rs1("int_company"). Each importer sets connection credentials from the sync config and picks
' full or incremental mode from rs1("int_status"). For incremental runs it passes the Date
' returned by initSync to the connector as its LastModified filter. It then lists resources (page
' by page, except for currencies), fetches each one in full with Get, and writes it on conn2
' through the shared query command, trying an update first and inserting if nothing matched. After
' rows are written, MelroroSyncHandler.UpdateSyncTime records progress on the sync config.
Imports System.Web.Script.Serialization
Imports FortnoxAPILibrary.Connectors
Imports JalraTor
Partial Module MelroroFortnox3
    ''' <summary>
    ''' Pages through projects and re-fetches each one. The first Get failure sets fetchFailed and
    ''' calls ClearSyncTime, and from then on UpdateSyncTime is skipped for every later item in this
    ''' run. Rows already written stay written.
    ''' </summary>
    Private Sub InvokeFortnox3ProjectsImport(syncConfig As external_sync_config)
        SetConnectionCredentials(syncConfig)
        Dim syncTime As Date
        ' Status 2 means a full sync: no LastModified filter is set and the update step is
        ' skipped, so every fetched project goes straight to INSERT.
        Dim fullSync As Boolean = rs1("int_status") = 2
        syncTime = initSync(fullSync, "imported_project")
        Dim fetchFailed As Boolean = False
        Dim connector As New FortnoxAPILibrary.Connectors.ProjectConnector
        If Not fullSync Then
            ' Incremental runs ask Fortnox only for projects changed since syncTime.
            connector.LastModified = syncTime
        End If
        ' The connector sends requests and reads responses as XML.
        connector.RequestXml = True
        connector.ResponseXml = True
        Dim count = 0
        Dim results As FortnoxAPILibrary.Projects
        Dim counter As Integer = 0
        ' Pages are numbered from 1. The loop always fetches at least one page and continues while
        ' fewer than TotalPages have been read, so TotalPages = 3 gives pages 1, 2 and 3. An error
        ' from Find exits the whole sub, leaving earlier pages already stored.
        Do
            count += 1
            connector.Page = count
            results = connector.Find
            If connector.HasError Then
                log("ERROR externalSyncImportFortnox3Projects: " & connector.Error.Message)
                Exit Sub
            End If
            Dim total As Integer = results.TotalResources
            For Each item As FortnoxAPILibrary.ProjectSubset In results.ProjectSubset
                ' The subset from Find is used only for its ProjectNumber; the full Project from
                ' Get supplies every stored field.
                Dim project As FortnoxAPILibrary.Project = connector.Get(item.ProjectNumber)
                If connector.HasError Then
                    log(String.Format("Fortnox Error on project import: {0} project item: {1}", connector.Error.Message, item.ProjectNumber.ToString))
                    fetchFailed = True
                    MelroroSyncHandler.ClearSyncTime(syncConfig)
                    ' Skips the database write, the counter and the sync-time update for this
                    ' project only; the remaining items are still processed.
                    Continue For
                End If
                Dim isClosed As Integer = 0
                ' Only COMPLETED maps to int_closed = 1; every other status stores 0.
                If project.Status = FortnoxAPILibrary.Connectors.ProjectConnector.Status.COMPLETED Then
                    isClosed = 1
                End If
                Dim updatedRows As Integer = 0
                Dim str As String = ""
                ' In incremental mode the row matching this project number and company is updated
                ' first, and its affected-row count decides whether an insert follows.
                If Not fullSync Then
                    str = "update imported_project set str_name = @name, str_date_of_beginning = @beginning, str_date_of_end = @end, str_responsible_of_project = @responsible, str_note1 = @note, int_closed = @closed " & "where str_code_of_project = @code " & "and int_company = @company"
                    query = New SqlClient.SqlCommand(str, conn2)
                    ' Left cuts each value to its column width: description 50, dates and leader
                    ' 20, comments 60 and project number 10 characters. Shorter strings pass
                    ' through unchanged.
                    query.Parameters.AddWithValue("@name", Left(project.Description, 50))
                    query.Parameters.AddWithValue("@beginning", Left(project.StartDate, 20))
                    query.Parameters.AddWithValue("@end", Left(project.EndDate, 20))
                    query.Parameters.AddWithValue("@responsible", Left(project.ProjectLeader, 20))
                    query.Parameters.AddWithValue("@note", Left(project.Comments, 60))
                    query.Parameters.AddWithValue("@closed", toSQLint(isClosed))
                    query.Parameters.AddWithValue("@code", Left(project.ProjectNumber, 10))
                    query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                    updatedRows = query.ExecuteNonQuery
                End If

                ' Zero affected rows means no existing row matched, or the update was skipped in a
                ' full sync, so the project is inserted. The insert applies the same truncations,
                ' so updated and inserted rows hold the same values.
                If updatedRows = 0 Then
                    str = "INSERT INTO imported_project (str_code_of_project, str_name, str_date_of_beginning, str_date_of_end, str_responsible_of_project, str_note1, int_closed, int_company ) values (@code, @name, @beginning, @end, @responsible, @note, @closed, @company)"
                    query = New SqlClient.SqlCommand(str, conn2)
                    query.Parameters.AddWithValue("@code", Left(project.ProjectNumber, 10))
                    query.Parameters.AddWithValue("@name", Left(project.Description, 50))
                    query.Parameters.AddWithValue("@beginning", Left(project.StartDate, 20))
                    query.Parameters.AddWithValue("@end", Left(project.EndDate, 20))
                    query.Parameters.AddWithValue("@responsible", Left(project.ProjectLeader, 20))
                    query.Parameters.AddWithValue("@note", Left(project.Comments, 60))
                    query.Parameters.AddWithValue("@closed", toSQLint(isClosed))
                    query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                    updatedRows = query.ExecuteNonQuery
                End If
                ' More than one affected row means several rows already share this code and
                ' company. The case is logged and the import carries on.
                If updatedRows > 1 Then
                    log("WARNING! externalSyncImportFortnox3Projects: updatedRows = " & updatedRows & " on " & str)
                End If

                counter += 1
                If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)
            Next
        Loop While count < toSQLint(results.TotalPages)
    End Sub

    ''' <summary>
    ''' Fetches currencies with a single Find call and no paging, so only the returned page is
    ''' processed. A failed Get is logged and that currency is skipped without touching the sync
    ''' time.
    ''' </summary>
    Private Sub InvokeFortnox3CurrenciesImport(syncConfig As external_sync_config)
        SetConnectionCredentials(syncConfig)
        Dim syncTime As Date
        Dim fullSync As Boolean = rs1("int_status") = 2
        syncTime = initSync(fullSync, "imported_currency")
        Dim connector As New FortnoxAPILibrary.Connectors.CurrencyConnector
        If Not fullSync Then
            ' Incremental runs fetch only currencies changed since syncTime.
            connector.LastModified = syncTime
        End If
        connector.RequestXml = True
        connector.ResponseXml = True
        Dim results As FortnoxAPILibrary.Currencies = connector.Find
        If connector.HasError Then
            log("ERROR externalSyncImportFortnox3Currencies: " & connector.Error.Message)
            Exit Sub
        End If
        For Each item As FortnoxAPILibrary.CurrencySubset In results.CurrencySubset
            Dim currency As FortnoxAPILibrary.Currency = connector.Get(item.Code)
            If connector.HasError Then
                log(String.Format("Fortnox Error on currency import: {0} currency item: {1}", connector.Error.Message, item.Code.ToString))
            Else
                Dim updatedRows As Integer = 0
                Dim str As String = ""
                If Not fullSync Then
                    ' The match uses the full code, while the stored value is its first 4
                    ' characters. For a three-letter code such as SEK the two are equal, so a
                    ' match leaves the row unchanged and only the row count matters for choosing
                    ' the insert.
                    str = "update imported_currency set str_code = @newcode where str_code = @code " & "and int_company = @company"
                    query = New SqlClient.SqlCommand(str, conn2)
                    query.Parameters.AddWithValue("@newcode", Left(currency.Code, 4))
                    query.Parameters.AddWithValue("@code", Left(currency.Code, Len(currency.Code)))
                    query.Parameters.AddWithValue("@company", Convert.ToString(rs1("int_company")))
                    updatedRows = query.ExecuteNonQuery
                End If

                ' With no matching row, or in a full sync, the currency is inserted with its code
                ' cut to 4 characters.
                If updatedRows = 0 Then
                    str = "INSERT INTO imported_currency (str_code, int_company ) values (@code, @company)"
                    query = New SqlClient.SqlCommand(str, conn2)
                    query.Parameters.AddWithValue("@code", Left(currency.Code, 4))
                    query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                    updatedRows = query.ExecuteNonQuery
                End If
                If updatedRows > 1 Then
                    log("WARNING! externalSyncImportFortnox3Currencies: updatedRows = " & updatedRows & " on " & str)
                End If
                ' The sync time moves forward only when a row was actually written.
                If updatedRows > 0 Then
                    MelroroSyncHandler.UpdateSyncTime(syncConfig)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Imports accounts with the same paging as projects. A failed Get is logged and only that
    ''' account is skipped; the sync time is neither cleared nor advanced for it.
    ''' </summary>
    Private Sub InvokeFortnox3AccountsImport(syncConfig As external_sync_config)
        SetConnectionCredentials(syncConfig)
        Dim syncTime As Date
        Dim fullSync As Boolean = rs1("int_status") = 2
        syncTime = initSync(fullSync, "imported_account")
        Dim connector As New FortnoxAPILibrary.Connectors.AccountConnector
        connector.RequestXml = True
        connector.ResponseXml = True
        'automatic paging doesn't work because TotalResources returned is always the total number of accounts in the system
        'and not the number of accounts in that page as specified in documentation
        If Not fullSync Then
            connector.LastModified = syncTime
        End If
        Dim count = 0
        Dim results As FortnoxAPILibrary.Accounts
        Dim counter As Integer = 0
        ' The loop runs at least once and keeps requesting pages while the page count is below the
        ' last reported TotalPages. An error from Find ends the sub immediately.
        Do
            count += 1
            connector.Page = count
            results = connector.Find
            If connector.HasError Then
                log("ERROR externalSyncImportFortnox3Accounts: " & connector.Error.Message)
                Exit Sub
            End If
            Dim total As Integer = results.TotalResources
            For Each item As FortnoxAPILibrary.AccountSubset In results.AccountSubset
                Dim account As FortnoxAPILibrary.Account = connector.Get(item.Number)
                If connector.HasError Then
                    log(String.Format("Fortnox Error on account import: {0} account item: {1}", connector.Error.Message, item.Number.ToString))
                Else
                    Dim updatedRows As Integer = 0
                    Dim str As String = ""
                    ' Only the exact string "true" gives int_inactive = 0; any other value,
                    ' including an empty one, gives 1.
                    Dim inactive As Object = IIf(account.Active = "true", 0, 1)
                    Dim project As Integer = 0
                    ' Project and cost-centre settings map OPTIONAL to 0, REQUIRED to 1 and
                    ' NOTALLOWED to 2. A value matching none of these keeps the default 0, which
                    ' is the same as OPTIONAL.
                    Select Case account.ProjectSettings
                        Case FortnoxAPILibrary.Connectors.AccountConnector.ProjectSettingsValue.OPTIONAL
                            project = 0
                        Case FortnoxAPILibrary.Connectors.AccountConnector.ProjectSettingsValue.REQUIRED
                            project = 1
                        Case FortnoxAPILibrary.Connectors.AccountConnector.ProjectSettingsValue.NOTALLOWED
                            project = 2
                    End Select
                    Dim profitCentre As Integer = 0
                    Select Case account.CostCenterSettings
                        Case FortnoxAPILibrary.Connectors.AccountConnector.CostCenterSettingsValue.OPTIONAL
                            profitCentre = 0
                        Case FortnoxAPILibrary.Connectors.AccountConnector.CostCenterSettingsValue.REQUIRED
                            profitCentre = 1
                        Case FortnoxAPILibrary.Connectors.AccountConnector.CostCenterSettingsValue.NOTALLOWED
                            profitCentre = 2
                    End Select

                    Dim accountDescription = account.Description

                    ' In incremental mode the account row matching this number and company is
                    ' updated in place; zero affected rows leads to the insert below.
                    If Not fullSync Then
                        str = "update imported_account set str_text = @text, " &
                              "int_inactive = @inactive, " &
                              "int_projectallowed = @projectallowed, " &
                              "int_profitcentreallowed = @profitcentreallowed " &
                              "where str_number = @number " &
                              "and int_company = @company"
                        query = New SqlClient.SqlCommand(str, conn2)
                        ' Descriptions longer than 50 characters are cut with Substring, so a
                        ' 60-character text keeps its first 50. Account numbers are cut to 6
                        ' characters with Left.
                        query.Parameters.AddWithValue("@text", If(accountDescription.Length > 50, accountDescription.Substring(0, 50), accountDescription))
                        query.Parameters.AddWithValue("@inactive", toSQLint(inactive))
                        query.Parameters.AddWithValue("@projectallowed", toSQLint(project))
                        query.Parameters.AddWithValue("@profitcentreallowed", toSQLint(profitCentre))
                        query.Parameters.AddWithValue("@number", Left(account.Number, 6))
                        query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                        updatedRows = query.ExecuteNonQuery
                    End If

                    ' Runs in a full sync or when no row matched, using the same truncations as
                    ' the update.
                    If updatedRows = 0 Then
                        str = "insert into imported_account (str_number, str_text, int_inactive, int_projectallowed, int_profitcentreallowed, int_company ) values (@number, @text, @inactive, @projectallowed, @profitcentreallowed, @company)"
                        query = New SqlClient.SqlCommand(str, conn2)
                        query.Parameters.AddWithValue("@number", Left(account.Number, 6))
                        query.Parameters.AddWithValue("@text", If(accountDescription.Length > 50, accountDescription.Substring(0, 50), accountDescription))
                        query.Parameters.AddWithValue("@inactive", toSQLint(inactive))
                        query.Parameters.AddWithValue("@projectallowed", toSQLint(project))
                        query.Parameters.AddWithValue("@profitcentreallowed", toSQLint(profitCentre))
                        query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                        updatedRows = query.ExecuteNonQuery
                    End If
                    If updatedRows > 1 Then
                        log("WARNING! externalSyncImportFortnox3Accounts: updatedRows = " & updatedRows & " on " & str)
                    End If

                    counter += 1
                    ' Sync time is recorded after each account that was written, so an interrupted
                    ' run keeps the progress it made.
                    MelroroSyncHandler.UpdateSyncTime(syncConfig)
                End If

            Next
        Loop While count < toSQLint(results.TotalPages)

    End Sub


    ''' <summary>
    ''' Imports Fortnox cost centres into imported_profitcentre, with paging, per-item error
    ''' handling and sync-time updates that follow the account importer. It also stamps rows using
    ''' the database server's clock.
    ''' </summary>
    Private Sub InvokeFortnox3ProfitCentres(syncConfig As external_sync_config)
        SetConnectionCredentials(syncConfig)
        Dim syncTime As Date
        Dim fullSync As Boolean = rs1("int_status") = 2
        syncTime = initSync(fullSync, "imported_profitcentre")
        Dim connector As New FortnoxAPILibrary.Connectors.CostCenterConnector
        If Not fullSync Then
            connector.LastModified = syncTime
        End If
        connector.RequestXml = True
        connector.ResponseXml = True
        Dim results As FortnoxAPILibrary.CostCenters
        Dim count = 0
        Dim counter As Integer = 0
        ' The page loop runs at least once and stops once the page count reaches TotalPages, or at
        ' the first Find error.
        Do
            count += 1
            connector.Page = count
            results = connector.Find
            If connector.HasError Then
                log("ERROR externalSyncImportFortnox3ProfitCentres: " & connector.Error.Message)
                Exit Sub
            End If
            Dim total As Integer = results.TotalResources
            For Each item In results.CostCenterSubset
                ' Each cost centre is re-fetched by its code to read its description.
                Dim profitCentre As FortnoxAPILibrary.CostCenter = connector.Get(item.Code)
                If connector.HasError Then
                    log(String.Format("Fortnox Error on cost center import: {0} cost center item: {1}", connector.Error.Message, item.Code.ToString))
                Else
                    Dim updatedRows As Integer = 0
                    Dim str As String = ""
                    If Not fullSync Then
                        ' An update also refreshes time_modified through getdate(), so the
                        ' timestamp comes from the database server rather than from this process.
                        str = "update imported_profitcentre set str_name = @name, time_modified = getdate() where str_code = @code and int_company = @company"
                        query = New SqlClient.SqlCommand(str, conn2)
                        ' Names are cut to 255 characters and codes to 6, in both the update and
                        ' the insert.
                        query.Parameters.AddWithValue("@name", Left(profitCentre.Description, 255))
                        query.Parameters.AddWithValue("@code", Left(profitCentre.Code, 6))
                        query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                        updatedRows = query.ExecuteNonQuery
                    End If

                    If updatedRows = 0 Then
                        ' A new row gets time_created and time_modified from the same getdate()
                        ' call style, so both start equal.
                        str = "INSERT INTO imported_profitcentre (str_code, str_name, int_company, time_created, time_modified) values (@code, @name, @company, " & "getdate()" & ", " & "getdate()" & ")"
                        query = New SqlClient.SqlCommand(str, conn2)
                        query.Parameters.AddWithValue("@code", Left(profitCentre.Code, 6))
                        query.Parameters.AddWithValue("@name", Left(profitCentre.Description, 255))
                        query.Parameters.AddWithValue("@company", toSQLint(rs1("int_company")))
                        updatedRows = query.ExecuteNonQuery
                    End If
                    If updatedRows > 1 Then
                        log("WARNING! externalSyncImportFortnox3ProfitCentres: updatedRows = " & updatedRows & " on " & str)
                    End If

                    counter += 1
                    ' Advances the sync time after each cost centre that was written, whether it
                    ' was updated or inserted.
                    MelroroSyncHandler.UpdateSyncTime(syncConfig)
                End If
            Next
        Loop While count < toSQLint(results.TotalPages)
    End Sub

End Module
