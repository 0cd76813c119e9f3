' Imports Fortnox articles into the imported_article table for the company named in an
' external_sync_config. The caller passes the logging, error, sync-time and value-conversion
' delegates and a SQL connection into the constructor. The dsn property is set separately, because
' SaveArticleBufferToDb opens its database context with it. InvokeFortnox3ArticleImport sets the
' API credentials and asks initSync for a start time. It then walks the article list page by page,
' fetches each article in full and buffers the rows, which SaveArticleBufferToDb writes in batches
' and once more at the end.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.IO
Imports FortnoxAPILibrary
Imports FortnoxAPILibrary.Connectors
Imports JalraTor

Namespace Fortnox3
Public Class Fortnox3IntegrationService

    ''' <summary>
    ''' Used only by initSync for the resync delete, which opens the connection if needed and closes
    ''' it afterwards.
    ''' </summary>
    Public Property conn As SqlConnection
    Public Property dsn As String
    Public HandleSynkException As Action(Of external_sync_config, String)
    Public UpdateSyncTime As Action(Of external_sync_config)
    Public log As Action(Of String)

    Public toSQLstr As Func(Of Object, String)
    Public toSQLint As Func(Of Object, Int32)
    Public toSQLdec As Func(Of Object, Double)
    ''' <summary>
    ''' The int_status value that marks a config as needing a full resync rather than an incremental
    ''' import.
    ''' </summary>
    Public externalSyncStatusResync As Int32

    Sub New(
           handleSynkExceptionArg As Action(Of external_sync_config, String),
           updateSyncTimeArg As Action(Of external_sync_config),
           logArg As Action(Of String),
           toSqLstrArg As Func(Of Object, String),
           toSqLintArg As Func(Of Object, Int32),
           toSqLdecArg As Func(Of Object, Double),
           externalSyncStatusResyncArg As Int32,
           connArg As SqlConnection)

        HandleSynkException = handleSynkExceptionArg
        UpdateSyncTime = updateSyncTimeArg
        log = logArg
        toSQLstr = toSqLstrArg
        toSQLint = toSqLintArg
        toSQLdec = toSqLdecArg
        externalSyncStatusResync = externalSyncStatusResyncArg
        conn = connArg
    End Sub

    ''' <summary>
    ''' The access token comes from str_parameter2 and the client secret from str_parameter1. Both
    ''' are set on ConnectionCredentials at type level, so they apply to connectors created after
    ''' this call.
    ''' </summary>
    Private Sub SetConnectionCredentials(syncConfig As external_sync_config)

        Dim AccessToken = syncConfig.str_parameter2
        Dim ClientSecret = syncConfig.str_parameter1

        ConnectionCredentials.AccessToken = AccessToken
        ConnectionCredentials.ClientSecret = ClientSecret
    End Sub

    ''' <summary>
    ''' Returns the modified-since time for the import. On resync it returns the 1970 epoch and,
    ''' unless table is "article", deletes the company's rows whose int_nodelete is null or 0.
    ''' Otherwise it returns time_lastrun minus 30 minutes, for example 10:00 becomes 09:30, so
    ''' there is an overlap with the previous run. If time_lastrun is Nothing or time_sync is DBNull
    ''' it returns the epoch.
    ''' </summary>
    Private Function initSync(syncConfig As external_sync_config, resync As Boolean, table As String) As DateTime

        If resync Then
            log("resync")
            initSync = New DateTime(1970, 1, 1, 0, 0, 0, 0).ToLocalTime

            If table <> "article" Then
                ' 1 is ConnectionState.Open, so an already open connection is reused.
                If conn.State <> 1 Then
                    conn.Open()
                End If
                'remove all rows so that no deleted record lingers in db
                Try
                    ' The table name and company id are concatenated into the statement, so
                    ' callers pass a fixed table name.
                    Dim command As SqlCommand = New SqlCommand("DELETE FROM " & table & " WHERE isnull(int_nodelete, 0) = 0 and int_company = " & syncConfig.int_company, conn)
                    command.ExecuteNonQuery()
                Finally
                    ' The connection is closed even if the delete throws; the exception still
                    ' propagates to the caller.
                    conn.Close()
                End Try
            End If
        Else
            initSync = If((IsDBNull(syncConfig.time_sync) = False), If(syncConfig.time_lastrun Is Nothing, New Date(1970, 1, 1, 0, 0, 0, 0).ToLocalTime, syncConfig.time_lastrun.Value.AddMinutes(-30)), New Date(1970, 1, 1, 0, 0, 0, 0).ToLocalTime)
        End If

    End Function

    Sub InvokeFortnox3ArticleImport(syncConfig As external_sync_config)


        SetConnectionCredentials(syncConfig)

        Dim resync As Boolean = syncConfig.int_status = externalSyncStatusResync
        Dim lastSync = initSync(syncConfig, resync, "imported_article")


        Dim connector As New ArticleConnector With {.RequestXml = True, .ResponseXml = True}

        ' LastModified is set only for incremental runs; a resync requests every article.
        If Not resync Then connector.LastModified = lastSync

        'Specify page and limit to display specific amount of resources
        Dim page As Integer = 1     'Which page 
        Dim limit As Integer = 500  'Resources per page
        Dim articles As New Articles

        Dim counter As Integer = 0


        Dim importedArticleBuffer = New List(Of imported_article)
        Dim articleBuffer = New List(Of Article)


        ' The loop condition uses TotalPages from the most recent successful Find response.
        Do
            'Set additional conditions
            connector.Page = page
            connector.Limit = limit
            connector.SortBy = Sort.By.Article.ArticleNumber
            connector.SortOrder = Sort.Order.Ascending

            Try
                'Search for resource
                articles = connector.Find()
            Catch e As IOException
                HandleSynkException(syncConfig, e.Message)
                ' Continue Do jumps to the Loop While test without advancing page. If the test
                ' passes against the previous response, the same page is requested again.
                Continue Do

            End Try

            'Always check if an exception has occured
            If connector.HasError Then
                'Connector error
                HandleSynkException(syncConfig, String.Format("ERROR externalSyncImportFortnox3Article: {0}", connector.Error.Message))
                ' A connector error ends paging, but rows already buffered are still saved after
                ' the loop.
                Exit Do
            End If

            'Just to display
            Dim totalResources = articles.TotalResources


            For Each article As ArticleSubset In articles.ArticleSubset

                Dim fortnoxArticle As Article = Nothing

                Dim success As Boolean = True

                ' Retries the Get until it completes without an IOException, reporting each
                ' failure through HandleSynkException. There is no retry limit.
                Do
                    'Get article
                    Try
                        fortnoxArticle = connector.Get(article.ArticleNumber)

                        If connector.HasError Then
                            log(String.Format("{0}", connector.Error.Message))
                            ' Continue For leaves both this Do and the current iteration, so an
                            ' article whose Get reports an error is skipped without being
                            ' buffered.
                            Continue For
                        End If

                        success = True
                        ' The article number is cut to 16 characters and the description to 255.
                        ' Left returns shorter strings unchanged.
                        importedArticleBuffer.Add(New imported_article With {.int_company = syncConfig.int_company, .str_no = Left(toSQLstr(fortnoxArticle.ArticleNumber), 16), .dec_pricebuy = toSQLdec(fortnoxArticle.PurchasePrice), .str_name = Left(toSQLstr(fortnoxArticle.Description), 255)})

                    Catch e As IOException
                        HandleSynkException(syncConfig, String.Format("ERROR  {0}", e.Message))
                        success = False

                    End Try
                Loop Until success

                'Always check if an exception has occured
                If connector.HasError Then
                    HandleSynkException(syncConfig, String.Format("ERROR externalSyncImportFortnox3Article: {0}, article item: {1},  {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}", connector.Error.Message, article.ArticleNumber, article.Description, article.DisposableQuantity, article.EAN, article.Housework, article.PurchasePrice, article.QuantityInStock, article.ReservedQuantity, article.StockPlace, article.StockValue, article.Unit, article.WebshopArticle, article.url))
                    Continue For
                End If


                ' Flushes once the buffer holds 101 rows, keeping each SaveChanges batch small.
                If importedArticleBuffer.Count > 100 Then
                    Call SaveArticleBufferToDb(importedArticleBuffer, syncConfig)
                    importedArticleBuffer.Clear()
                End If


                counter += 1
                ' Called after every buffered article, not once per run.
                UpdateSyncTime(syncConfig)
            Next

            page = page + 1
        Loop While page <= toSQLint(articles.TotalPages)

        ' Writes the remainder that never reached the batch threshold.
        If importedArticleBuffer.Count > 0 Then
            Call SaveArticleBufferToDb(importedArticleBuffer, syncConfig)
            articleBuffer.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Upserts by str_no and company. A new number is added, while an existing row gets its
    ''' purchase price and name updated. All changes are committed with a single SaveChanges.
    ''' SingleOrDefault throws if the table already holds two matching rows.
    ''' </summary>
    Private Sub SaveArticleBufferToDb(importedArticleBuffer As List(Of imported_article), syncConfig As external_sync_config)
        Using db As New Models.MelroroContext(dsn)

            For Each article In importedArticleBuffer
                Dim existingArticle = db.imported_article.SingleOrDefault(Function(a) (a.str_no = article.str_no) And a.int_company = syncConfig.int_company)
                If existingArticle Is Nothing Then
                    db.imported_article.Add(article)
                Else
                    existingArticle.dec_pricebuy = article.dec_pricebuy
                    existingArticle.str_name = article.str_name
                End If
            Next

            db.SaveChanges()
        End Using
    End Sub


End Class
End Namespace
