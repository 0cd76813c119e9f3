' Runs scheduled Fortnox synchronisation for one external_sync_config row. The entry point picks
' an import routine from the resource type of the current rs1 record, or for type 73 works through
' the company's pending external_sync queue with time-based retry backoff. Module-level state ties
' the steps together: rs1 supplies the company and config ids, rs2, id and int_attempts hold the
' queue row being processed, and conn2 and conn3 carry the reads and writes. The article import
' pages through Fortnox articles, writes the active ones into imported_article, and advances or
' clears the config's sync time as fetches succeed or fail.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO
Imports FortnoxAPILibrary
Imports FortnoxAPILibrary.Connectors
Imports FortnoxAPILibrary.Sort
Imports Newtonsoft.Json
Imports JalraTor

' Just to declare some namespaces for easy access.
Partial Module MelroroFortnox3

    ''' <summary>
    ''' Dispatches on rs1's int_resourcetype, not on syncConfig, so rs1 must already be positioned
    ''' on the config row being handled. Codes 59 and 75 match but do nothing, and any other code
    ''' falls through without action.
    ''' </summary>
    Public Sub syncHandlerFortnox3(syncConfig As external_sync_config)
        ' A new connection object is assigned to the module-level conn on every call, while the
        ' branches below use conn2 and conn3.
        conn = New SqlConnection(dsn)

        Select Case rs1("int_resourcetype")
            Case 66 ' Archive import from Fortnox.
                InvokeFortnox3ArticleImport(syncConfig)
            Case 67 ' Archive import from Fortnox.
                InvokeFortnox3CustomerImport(syncConfig)
            Case 68
                InvokeFortnox3InvoiceImport(syncConfig)
            Case 69
                InvokeFortnox3PriceImport(syncConfig)
            Case 70
                InvokeFortnox3PriceListImport(syncConfig)
            Case 71
                InvokeFortnox3SupplierinvoiceImport(syncConfig)
            Case 72
                InvokeFortnox3VoucherImport(syncConfig)
            Case 73
                ' The queue is read only when externalSyncToProcessExists reports pending work for
                ' the company in rs1.
                If externalSyncToProcessExists(rs1("int_company")) Then

                    ' Read sync queue for Company. Order by int_objecttype to process in an efficient order.
                    ' This is important, since some object types depend on others with a higher precedence.
                    '   The sync queue will most likely contain only 1 data object type.
                    Dim objectTypes As New List(Of String) From {0, 1, 2, 3, 4, 8}
                    ' A row's eligibility depends on its attempt count and the time since its last
                    ' try. A new row is taken at once, one failed attempt waits 600 seconds, two
                    ' wait 7200 and three wait 72000, while four or more are never taken. A row
                    ' with int_noretry set is taken only on its first attempt. For example, a row
                    ' with int_attempts = 1 executed 300 seconds ago is skipped until more than
                    ' 600 seconds have passed. The integer list joins into "0,1,2,3,4,8" for the
                    ' IN clause.
                    Dim querytxt = "select * from external_sync with (nolock) where time_completed is null and int_company = " & rs1("int_company") & " " & _
                        "and int_objecttype in (" & Join(objectTypes.ToArray, ",") & ") " & _
                        "and ( " & _
                        "(isnull(int_attempts, 0) = 0) or " & _
                        "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " &
                        "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " &
                        "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) " & _
                        ") " & _
                        "and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) " & _
                        "order by int_company, id"

                    ' The reader runs on conn2 while the per-row updates go through conn3, which
                    ' keeps the writes off the connection that rs2 is reading from.
                    query = New SqlCommand(querytxt, conn2)
                    rs2 = query.ExecuteReader
                    While rs2.Read
                        ' id and int_attempts are module-level variables, and the update
                        ' statements below build their WHERE clauses from id.
                        id = rs2("id")
                        int_attempts = rs2("int_attempts")
                        log("Begin processing external_sync.id: " & id)

                        Try
                            If sync_debug Then
                                log("Starting watchdog timer")
                            End If

                            syncStatus = False
                            Dim stopWatch = System.Diagnostics.Stopwatch.StartNew()

                            ' The attempt is counted and stamped before processing. A row whose
                            ' processing throws therefore still moves up the backoff schedule in
                            ' the query above.
                            query = New SqlCommand("update external_sync set time_executed = getdate(), int_attempts = isnull(int_attempts, 0) + 1 where id = " & id, conn3)
                            query.ExecuteNonQuery()

                            processEntryFortnox()

                            ' Reached only when processEntryFortnox returns without throwing; the
                            ' config then records the last processed queue id as str_synckey.
                            query = New SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = " & id & " where id = " & rs1("id"), conn3)
                            query.ExecuteNonQuery()

                        Catch ex As Exception
                            ' The error is logged and the loop moves on to the next row. This
                            ' handler does not set time_completed, so the row stays open to the
                            ' backoff rules.
                            log(ex.ToString)
                        End Try
                    End While

                    rs2.Close()
                End If
            Case 74
                InvokeFortnox3MelroroArticleImport(syncConfig)
            Case 75
            Case 76
                InvokeFortnox3SuppliersImport(syncConfig)
            Case 77
                InvokeFortnox3ProfitCentres(syncConfig)
            Case 78 ' Archive import from Fortnox.
                InvokeFortnox3AccountsImport(syncConfig)
            Case 79 ' Archive import from Fortnox.
                InvokeFortnox3CurrenciesImport(syncConfig)
            Case 80
                InvokeFortnox3ProjectsImport(syncConfig)
            Case 59 ' Upload voucher to Fortnox.
            Case 153
                InvokeFortnox3InvoicePaymentImport(syncConfig)
            Case 154
                InvokeFortnox3SupplierinvoicePaymentImport(syncConfig)

        End Select

    End Sub

    ''' <summary>
    ''' Copies the config's credentials into the library's ConnectionCredentials, taking the access
    ''' token from str_parameter2 and the client secret from str_parameter1. The article import
    ''' calls this before it creates its connector.
    ''' </summary>
    Private Sub SetConnectionCredentials(syncConfig As external_sync_config)
        Dim accessToken As String = syncConfig.str_parameter2
        Dim clientSecret As String = syncConfig.str_parameter1

        ConnectionCredentials.AccessToken = accessToken
        ConnectionCredentials.ClientSecret = clientSecret
    End Sub

#Region "### IMPORT ###"


#Region "### PROJECT ###"

#Region "## ARTICLE ##"

    ''' <summary>
    ''' Imports Fortnox articles page by page, fetching each article's full record and writing the
    ''' active ones to imported_article for the company in rs1. An int_status of 2 means a full
    ''' import; otherwise only articles modified since the time returned by initSync are requested.
    ''' </summary>
    Private Sub InvokeFortnox3ArticleImport(syncConfig As external_sync_config)

        SetConnectionCredentials(syncConfig)

        ' The Article to fetch data with.
        Dim articleConnector As ArticleConnector

        ' Aggregated articles data from all pages.
        Dim allArticles As Articles

        ' Article fetched and harmonized form the API.
        Dim article As FortnoxAPILibrary.Article = Nothing

        ' True whenever the full article list from Fortnox is updated. False when only the
        ' changes-list is fetched (articles changed since last fetch).
        Dim shouldUpdateFull As Boolean = syncConfig.int_status = 2
        Dim lastModified = initSync(syncConfig, shouldUpdateFull, "imported_article")
        Dim fetchFailed As Boolean = False

        ' Initialize connector.
        articleConnector = New ArticleConnector With {
            .RequestXml = True,
            .ResponseXml = True
        }

        ' We only want a few recently modified articles in each round. For full import,
        ' we always want all articles.
        If shouldUpdateFull = False Then
            articleConnector.LastModified = lastModified
        End If

        Dim pageNo = 1
        ' Pages of 500 are requested and sorted by article number, so the page order stays stable
        ' across requests.
        Dim pageSize = 500

        ' Query Fortnox for article changes.
        Dim resultCount = 0

        Do
            articleConnector.Page = pageNo
            articleConnector.Limit = pageSize
            articleConnector.SortBy = By.Article.ArticleNumber
            articleConnector.SortOrder = Sort.Order.Ascending
            Try
                allArticles = articleConnector.Find()
            Catch ex As IOException
                HandleSynkException(syncConfig, ex.Message)
                ' An I/O error on the page query ends the whole import, as an API error does.
                Exit Sub
            End Try

            ' If an error occured, write a message on the torranor tool.
            If articleConnector.HasError Then
                Dim errormess As String = "ERROR externalSyncImportFortnox3Article: " + articleConnector.Error.Message
                HandleSynkException(syncConfig, errormess)
                ' An API error on a list page stops the whole import, and articles written from
                ' earlier pages remain in the table.
                Exit Sub
            End If

            ' Import each article into the database.
            Dim totalPages = allArticles.TotalResources

            Dim currentPage = 1
            For Each articleSubset As ArticleSubset In allArticles.ArticleSubset
                Dim shouldRetry = True
                Dim tries = 0

                ' The loop repeats while shouldRetry is False. An IOException sets it to False and
                ' repeats the Get, and a successful Get sets it to True and leaves the loop. On an
                ' API error, or after five IOExceptions, the article is skipped with Continue For
                ' and fetchFailed is set.
                Do
                    Try
                        ' Get completedata of Article with Number articleNumber
                        article = articleConnector.Get(articleSubset.ArticleNumber)
                        If articleConnector.HasError Then
                            log($"{articleConnector.Error.Message}")
                            fetchFailed = True
                            ' Clearing the sync time here, together with the fetchFailed guard
                            ' further down, keeps this run from recording progress past an article
                            ' it could not read.
                            MelroroSyncHandler.ClearSyncTime(syncConfig)
                            Continue For
                        End If
                        shouldRetry = True
                    Catch ex As IOException
                        log("ERROR " + ex.Message)
                        shouldRetry = False
                        ' An article that keeps failing is skipped after five tries.
                        tries += 1
                        If tries >= 5 Then
                            fetchFailed = True
                            MelroroSyncHandler.ClearSyncTime(syncConfig)
                            Continue For
                        End If
                    End Try
                Loop While shouldRetry = False

                If articleConnector.HasError Then
                    log("ERROR externalSyncImportFortnox3Article: " + articleConnector.Error.Message) ' If an error occured, write a message on the torranor tool.
                    ' Logs the list-page fields of the article for diagnosis.
                    log("article item: " + articleSubset.ArticleNumber + ", " + articleSubset.Description + ", " + articleSubset.DisposableQuantity + ", " + articleSubset.EAN + ", " + articleSubset.Housework + ", " + articleSubset.PurchasePrice + ", " + articleSubset.QuantityInStock + ", " + articleSubset.ReservedQuantity + ", " + articleSubset.StockPlace + ", " + articleSubset.StockValue + ", " + articleSubset.Unit + ", " + articleSubset.WebshopArticle + ", " + articleSubset.url)
                Else

                    ' Only articles whose Active value is the string "true" are written, but
                    ' inactive ones are still counted in resultCount.
                    If article.Active = "true" Then
                        Dim _updatedRows = 0
                        Dim sqlQuery = ""

                        ' In full mode the update is skipped, so _updatedRows stays 0 and every
                        ' active article goes to the insert.
                        If Not shouldUpdateFull Then
                            sqlQuery = "update imported_article " & _
                                                "set dec_pricebuy = " & toSQLdec(article.PurchasePrice) & ", " & _
                                                "str_name = @str_name " & _
                                                "where str_no = @str_no " & _
                                                "and int_company = '" & rs1("int_company") & "'"

                            Dim updateCommand As New SqlCommand(sqlQuery, conn2)
                            ' The name and number are cut to 255 characters and passed as
                            ' parameters, while the price enters the SQL text through toSQLdec.
                            updateCommand.Parameters.AddWithValue("@str_name", Left(article.Description, 255))
                            updateCommand.Parameters.AddWithValue("@str_no", Left(article.ArticleNumber, 255))
                            _updatedRows = updateCommand.ExecuteNonQuery()

                        End If

                        ' An incremental update that matched no row means the article is new for
                        ' this company, so it is inserted.
                        If _updatedRows = 0 Then
                            ' Not present in the database. Insert it now.
                            sqlQuery = "INSERT INTO imported_article " & _
                                                "(int_company, str_no, dec_pricebuy, str_name) " & _
                                                "values " & _
                                                "('" & rs1("int_company") & "', @str_no, '" & toSQLdec(article.PurchasePrice) & "', @str_name)"
                            Dim insertCommand As New SqlCommand(sqlQuery, conn2)
                            insertCommand.Parameters.AddWithValue("@str_no", Left(article.ArticleNumber, 255))
                            insertCommand.Parameters.AddWithValue("@str_name", Left(article.Description, 255))
                            _updatedRows = insertCommand.ExecuteNonQuery()
                        End If

                        ' More than one updated row means that several imported_article rows share
                        ' this number and company. All of them were updated, and a warning is
                        ' logged.
                        If _updatedRows > 1 Then
                            log("WARNING! externalSyncImportFortnox3Article: " & "updatedRows = " & _updatedRows & " on " & sqlQuery)
                        End If
                    End If

                    resultCount += 1
                    ' The sync time advances after each written article only until the first fetch
                    ' failure in this run, so a cleared time is not set again.
                    If Not fetchFailed Then UpdateSyncTime(syncConfig)
                End If
            Next
            ' Paging continues until pageNo passes TotalPages from the last response. For example,
            ' with TotalPages 3 the import fetches pages 1, 2 and 3 and stops when pageNo reaches
            ' 4.
            pageNo += 1
        Loop While pageNo <= toSQLint(allArticles.TotalPages)

    End Sub

#End Region

#End Region


#End Region


#Region "### EXPORT ###"


#Region "### EXPORT PROJECT ###"


#End Region


#End Region

End Module
