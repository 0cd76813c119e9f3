' Imports Fortnox articles into the local article tables for one sync configuration. The routine
' reads the article list page by page, 500 at a time, sorted by article number. For each entry it
' fetches the full article, can skip it through a regular-expression filter on the note, and maps
' the unit to an object_value row, creating that row when it is missing. It then updates the local
' article with the same number, or inserts a new one if the Fortnox article is active. Last, it
' adds or removes the company's article_imported_link row according to the active flag. The code
' expects rs1 to hold the sync row and conn2 to be open.
Imports System.IO
Imports System.ServiceModel
Imports JalraTor
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports FortnoxAPILibrary
Imports FortnoxAPILibrary.Connectors
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.RegularExpressions

Partial Module MelroroFortnox3

    Private Sub InvokeFortnox3MelroroArticleImport(ByVal syncConfig As JalraTor.external_sync_config)
        SetConnectionCredentials(syncConfig)
        ' Status 2 means a full re-sync. It drops the LastModified filter and sends every article
        ' through the write path, even when its number equals str_synckey.
        Dim syncStatus = rs1("int_status")
        Dim reInit As Boolean = (syncStatus = 2)
        Dim syncDate = initSync(reInit, "article")
        ' Once set, this stays True for the rest of the run, so UpdateSyncTime is not called again
        ' after the first ClearSyncTime.
        Dim fetchFailed As Boolean = False

        Dim sqlcmd As SqlCommand
        Dim connectorArticle As New ArticleConnector
        ' Only poll updated articles unless a full re-sync is expected.
        If Not reInit Then connectorArticle.LastModified = syncDate
        connectorArticle.RequestXml = True
        connectorArticle.ResponseXml = True
        Dim createArticles As Integer = 0
        ' Get Fortnox articles

        Dim pageIterator As Integer = 1
        ' With 1234 articles the service reports three pages, so the loop requests pages 1, 2 and
        ' 3.
        Dim pageLimit As Integer = 500
        Dim articleSubsets As Articles

        ' The loop condition is checked after each page, against the TotalPages value from the
        ' latest Find.
        Do
            connectorArticle.Page = pageIterator
            connectorArticle.Limit = pageLimit
            connectorArticle.SortBy = Sort.By.Article.ArticleNumber
            connectorArticle.SortOrder = Sort.Order.Ascending
            Try
                articleSubsets = connectorArticle.Find
            Catch ex As IOException
                log(ex.Message)
                ' The page cannot be read, so the import stops here.
                Exit Do
            End Try
            ' An error with a returned result still lets the page be processed. Only a Nothing
            ' result ends the import.
            If connectorArticle.HasError Then
                log("ERROR externalSyncImportFortnox3MelroroArticle: " + connectorArticle.Error.Message)
                If articleSubsets Is Nothing Then Exit Do
            End If
            Dim totalResources As Integer = articleSubsets.TotalResources

            ' The filter is read again for each page. A DBNull value gives an empty filter, which
            ' lets every article through.
            Dim filter As String = ""
            If Not IsDBNull(rs1("str_parameter3")) Then filter = rs1("str_parameter3")

            ' These counters are reset for each page.
            Dim importedArticles As Integer = 0
            Dim importedCategories As Integer = 0
            Dim fetchedArticles As String = ""

            For Each subset As ArticleSubset In articleSubsets.ArticleSubset
                ' The full article is fetched by number because Note, Active and PurchasePrice are
                ' read from it.
                Dim fa As FortnoxAPILibrary.Article = connectorArticle.Get(subset.ArticleNumber)
                ' A failed fetch skips only this article, and the rest of the page is still
                ' processed.
                If connectorArticle.HasError Then
                    log(String.Format("Fortnox Error on melroro article import: {0}", connectorArticle.Error.Message))
                    fetchFailed = True
                    MelroroSyncHandler.ClearSyncTime(syncConfig)
                    Continue For
                End If

                importedArticles = importedArticles + 1

                If connectorArticle.HasError Then
                    log("ERROR externalSyncImportFortnox3MelroroArticle: " + connectorArticle.Error.Message)
                    log("article item: " & subset.ArticleNumber & ", " & subset.Description & ", " & subset.DisposableQuantity & ", " & subset.EAN & ", " & subset.Housework & ", " & subset.PurchasePrice & ", " & subset.QuantityInStock & ", " & subset.ReservedQuantity & ", " & subset.StockPlace & ", " & subset.StockValue & ", " & subset.Unit & ", " & subset.WebshopArticle & ", " & subset.url)
                Else
                    fetchedArticles += "," & fa.ArticleNumber

                    ' Both the note and the pattern are upper-cased, so the match ignores case.
                    ' With filter "web", a note "Web shop" passes, and an article with no note is
                    ' tested as an empty string and skipped. A skipped article also skips the
                    ' sync-time update below.
                    If filter <> "" AndAlso Not Regex.IsMatch(If(fa.Note, "").ToUpper, filter.ToUpper) Then
                        Continue For          ' keep passing from sync
                    End If

                    Dim key As String = fa.ArticleNumber
                    ' Or evaluates both sides. The article is written when its number differs from
                    ' str_synckey or a full re-sync is running.
                    If isnull(rs1("str_synckey"), "") <> key Or syncStatus = 2 Then

                        Dim articleName As String = fa.Description
                        Dim articleUnit As Integer = 0
                        Dim unit As String = fa.Unit
                        ' The unit is matched on its exact name. A missing
                        ' unit is looked up as an empty string.
                        Dim unitCmd As New SqlCommand("select int_no from object_value where int_property = (select id from object_property where str_name = 'article_unit') and str_name = @unit", conn2)
                        unitCmd.Parameters.AddWithValue("@unit", If(unit, ""))
                        rs2 = unitCmd.ExecuteReader
                        Try
                            If rs2.Read Then
                                articleUnit = rs2("int_no")
                                rs2.Close()
                            Else
                                rs2.Close()
                                ' The new unit gets the next int_no within the article_unit
                                ' property. Existing numbers 1, 2 and 5 give 6, and no existing
                                ' units give 1 through isnull.
                                sqlcmd = New SqlCommand("insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon) values " & _
                                         "((select id from object_property where str_name = 'article_unit'), " & _
                                         "(select isnull(max(int_no), 0) + 1 from object_value where int_property = (select id from object_property where str_name = 'article_unit')), " & _
                                         "@unit, " & _
                                         "'', " & _
                                         "0, " & _
                                         "'0,1', '', getdate(), '')", conn2)
                                sqlcmd.Parameters.AddWithValue("@unit", If(unit, ""))
                                sqlcmd.ExecuteNonQuery()
                                importedCategories = importedCategories + 1

                                ' The row is read again to get the int_no that the insert
                                ' assigned.
                                sqlcmd = New SqlCommand("select int_no from object_value where int_property = (select id from object_property where str_name = 'article_unit') and str_name = @unit", conn2)
                                sqlcmd.Parameters.AddWithValue("@unit", If(unit, ""))
                                log(sqlcmd.CommandText)
                                rs2 = sqlcmd.ExecuteReader
                                If rs2.Read Then
                                    articleUnit = rs2("int_no")
                                End If
                                rs2.Close()

                                ' This counts created units, not created articles.
                                createArticles = createArticles + 1
                            End If
                        Catch ex As Exception
                            log("ERROR externalSyncImportFortnox3MelroroArticle: " & ex.Message & ", " & If(sqlcmd Is Nothing, unitCmd.CommandText, sqlcmd.CommandText))
                            ' The exception is rethrown, so a unit lookup or insert failure ends
                            ' the whole import. Article write errors further down are only logged.
                            Throw ex
                        End Try

                        Try

                            Dim articleID As Integer = 0
                            ' The update is tried first, keyed on the article number cut to 255
                            ' characters. If it affects any row, the article already exists and
                            ' its id is looked up. Existing articles are updated whatever their
                            ' Active value.
                            If New SqlCommand("update article set str_name = '" & toSQLstr(Left(articleName, 255)) & "', int_unit = " & toSQLint(articleUnit) & " " & _
                                      "where str_no = '" & toSQLstr(Left(fa.ArticleNumber, 255)) & "'", conn2).ExecuteNonQuery > 0 Then
                                rs2 = New SqlCommand("select top 1 id from article with(nolock) where str_no = '" & toSQLstr(Left(fa.ArticleNumber, 255)) & "'", conn2).ExecuteReader
                                If rs2.Read Then
                                    articleID = rs2("id")
                                End If
                                rs2.Close()
                            ElseIf fa.Active = "true" Then
                                Dim sortOrder As String = "group"
                                Dim articleCategory As Integer = 0
                                Dim ss As String = sortOrder
                                ' Categories qualify when str_parameter holds a fortnox= list
                                ' containing "group". For "a=1&fortnox=group,misc&b=2", the text
                                ' after "fortnox=" is cut at "&" to "group,misc", which splits to
                                ' a list containing "group". The first match wins.
                                rs2 = New SqlCommand("select int_no, str_parameter from object_value where int_property = (select id from object_property where str_name = 'article_category') and str_parameter like '%fortnox=%'", conn2).ExecuteReader
                                While rs2.Read
                                    If Split(Split(Split(rs2("str_parameter"), "fortnox=")(1), "&")(0), ",").Contains(ss) Then
                                        articleCategory = rs2("int_no")
                                        Exit While
                                    End If
                                End While
                                rs2.Close()

                                ' Without a matching category, the default_article_category
                                ' setting is used. If that setting is absent, the category stays
                                ' 0.
                                If articleCategory = 0 Then
                                    rs2 = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_category'", conn2).ExecuteReader
                                    If rs2.Read Then
                                        articleCategory = rs2("str_value")
                                    End If
                                    rs2.Close()
                                End If

                                Dim articleType As Integer = 0
                                rs2 = New SqlCommand("select str_value from meta_setting where str_property = 'default_article_type'", conn2).ExecuteReader
                                If rs2.Read Then
                                    articleType = rs2("str_value")
                                End If
                                rs2.Close()

                                ' Sale price and int_no are inserted as 0, and the producttype is
                                ' fixed at 2. scope_identity in the same batch returns the new id.
                                rs2 = New SqlCommand("insert into article (str_no, str_name, int_unit, dec_pricebuy, dec_price, int_no, int_category, int_producttype, time_created, int_deleted, int_type, int_flags) values " & _
                                            "('" & toSQLstr(Left(fa.ArticleNumber, 255)) & "', " & _
                                            "'" & toSQLstr(Left(articleName, 255)) & "', " & _
                                            toSQLint(articleUnit) & ", " & _
                                            toSQLdec(fa.PurchasePrice) & ", " & _
                                            "0, " & _
                                            "0, " & _
                                            toSQLint(articleCategory) & ", " & _
                                            2 & ", " & _
                                            "getdate(), " & _
                                            "0, " & _
                                            toSQLint(articleType) & ", " & _
                                            "0" & "); select scope_identity()", conn2).ExecuteReader
                                Try
                                    If rs2.Read Then
                                        articleID = rs2(0)
                                    End If
                                Finally
                                    rs2.Close()
                                End Try
                            End If

                            ' Links are kept only when an article id was found or created. A link
                            ' is matched on company, imported number and article id.
                            If articleID > 0 Then
                                rs2 = New SqlCommand("select top 1 id from article_imported_link with(nolock) where int_company = " & rs1("int_company") & " and str_imported_articleno = '" & toSQLstr(Left(fa.ArticleNumber, 255)) & "' and int_article = " & toSQLint(articleID), conn2).ExecuteReader
                                Dim importExists As Boolean = rs2.Read
                                Dim importID As Integer = 0
                                If importExists Then
                                    importID = rs2("id")
                                End If
                                rs2.Close()

                                If importExists Then
                                    ' An existing link is removed when the article turns inactive.
                                    ' A missing link is created only for active articles.
                                    If fa.Active = "false" Then
                                        Call New SqlCommand("delete from article_imported_link where id = " & importID, conn2).ExecuteNonQuery()
                                    End If
                                ElseIf fa.Active = "true" Then
                                    Call New SqlCommand("insert into article_imported_link (int_company, str_imported_articleno, int_article) values (" & rs1("int_company") & ", " & _
                                            "'" & toSQLstr(Left(fa.ArticleNumber, 255)) & "', " & toSQLint(articleID) & ")", conn2).ExecuteNonQuery()
                                End If
                            End If

                        Catch ex As Exception
                            ' Errors while writing the article or its link are logged, and the
                            ' import goes on with the next article.
                            log("ERROR externalSyncImportFortnox3MelroroArticle: " & ex.Message)
                        End Try
                    End If

                    ' The sync time advances after each article that gets past the filter, as long
                    ' as no fetch has failed in this run.
                    If Not fetchFailed Then MelroroSyncHandler.UpdateSyncTime(syncConfig)
                End If
            Next
            pageIterator = pageIterator + 1
        Loop While pageIterator <= toSQLint(articleSubsets.TotalPages)
    End Sub
End Module
