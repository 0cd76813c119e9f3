' Runs one external sync job described by the configuration row currently held in rs1, choosing
' the work by its int_resourcetype. Article imports read fetched text files line by line and
' create any missing suppliers, units, articles and optional pricelist and price rows. Invoice and
' order imports parse fetched XML, resolve the supplier, work order and project, and insert EDI
' headers and lines on the shared connection conn. They then file the local copies and delete the
' server copies. Project and work order exports write XML files for at most 30 changed rows per
' run, upload them in a fixed order and store a time_sync boundary on the configuration row, where
' the next run resumes.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Linq
Imports JalraTor
Imports JalraTor.Models
Imports JalraTor.EntityFramework
Imports System.Threading
Imports System.Text.RegularExpressions

Partial Public Module SymbrioIntegration

#Region "External SyncHandler"

#Region "external_syncronization"

    ''' <summary>
    ''' Every branch reads its settings from rs1, so rs1 must already hold the external_sync_config
    ''' row to run before this is called. Resource types 167, 168 and 220 import, and 165 and 166
    ''' export. 164 matches but does nothing, and any other value falls through the Select without
    ''' doing any work.
    ''' </summary>
    Public Sub SyncHandlerSymbrio(Optional debugg As Boolean = False)
        Dim _config As JalraTor.external_sync_config = Nothing
        Using ctx As New MelroroContext(dsn)
            Dim configId As Integer = rs1("id")
            ' The entity form of the same configuration row is loaded only to be passed to
            ' ImportSymbrioFiles and ImportSymbrioFilesFromFolder. SingleOrDefault leaves it
            ' Nothing when no row has this id and throws if more than one does.
            _config = (From o In ctx.external_sync_config
                Where o.id = configId).SingleOrDefault
        End Using

        Select Case rs1("int_resourcetype")
            Case 167 ' Symbrio import articles
                ' Parameters 1 to 3 go only to ImportSymbrioFiles. p5 becomes every article's
                ' int_type and str_parameter6 every article's int_category, each converted with
                ' toSQLint when the article is saved.
                Dim p1 As String = rs1("str_parameter1")
                Dim p2 As String = rs1("str_parameter2")
                Dim p3 As String = rs1("str_parameter3")
                Dim p4 As String = rs1("str_parameter4")
                Dim p5 As String = rs1("str_parameter5")
                Dim defaultArticleCategoryHint As String = rs1("str_parameter6")
                ' Pricelist handling is on only when str_parameter9 is exactly "1". Any other
                ' value, including an empty one, skips both the pricelist and the price rows for
                ' the whole run.
                Dim priceListimport As String = rs1("str_parameter9") = "1"
                Using ctx As New MelroroContext(dsn)
                    ' An empty type or category parameter falls back to the meta_setting rows
                    ' default_article_type and default_article_category. If such a setting is
                    ' missing, the ?. leaves Nothing. If a property name occurs twice,
                    ' SingleOrDefault throws, and that is not caught here.
                    If p5 = "" Then
                        p5 = (From m In ctx.meta_setting
                            Where m.str_property = "default_article_type").SingleOrDefault?.str_value
                    End If
                    If defaultArticleCategoryHint = "" Then
                        defaultArticleCategoryHint = (From m In ctx.meta_setting
                            Where m.str_property = "default_article_category").SingleOrDefault?.str_value
                    End If
                End Using


                ' *** Get the Article Files from Symbrio FTP Server and put them in temp dir
                Dim symbrioArticleFiles As New List(Of String)
                ' A failed fetch is only logged. The list stays empty, no file is processed and
                ' the run still ends with the done message.
                Try
                    symbrioArticleFiles = ImportSymbrioFiles("Articles", p1, p2, p3, _config)
                Catch ex As Exception
                    log($"Error fetching article files from Symbrio - {ex.Message}")
                End Try

                ' this cache may not work, different unit int for each unit but the same string?
                Dim unitCache As New Dictionary(Of String, Integer)

                ' Each file is handled in four steps: supplier, pricelist, unit cache, then each
                ' article line. The lines need both the supplier number and the unit numbers.
                ' unitCache is shared across all files of this run, so a unit created for one line
                ' is reused by later lines and files.
                For Each f In symbrioArticleFiles
                    ' *** Create Supplier if not exists
                    log($"Process file: {f}")
                    Dim s As String = GetSupplierIdentificationFromArticleFile(f)
                    Dim ArticleSupplierNumber As Integer = 0
                    ' The supplier is first resolved by the supplieridentification key. An
                    ' exception is logged and leaves the number at 0, which the check below treats
                    ' the same as not found.
                    Try
                        ArticleSupplierNumber = MelroroEdiImport.ResolveArticleSupplierNumber("supplieridentification", s)
                    Catch ex As Exception
                        log($"Error resolving article supplier number - {ex.Message}")
                    End Try
                    ' Both comparisons are true only when the number is 0. A missing or failed
                    ' lookup therefore creates the supplier from the identification string, with
                    ' an empty organisation number, and continues with the number
                    ' AddArticleSupplier returns.
                    If ArticleSupplierNumber = False Or ArticleSupplierNumber = Nothing Then
                        Dim suparr As String() = {$"supplieridentification={s}", "supplierOrganisationNumber="}
                        ArticleSupplierNumber = MelroroEdiImport.AddArticleSupplier(s, suparr)
                    End If
                    ' The pricelist number is the supplier number plus 1000, kept as text:
                    ' supplier 42 gives "1042". The same string keys the imported_pricelist row
                    ' and every imported_price row of this file.
                    Dim priceListNoString As String = 1000 + ArticleSupplierNumber

                    ' *** Create Pricelist if not exists
                    If priceListimport And ArticleSupplierNumber > 0 Then
                        ' The pricelist is ensured only when pricelist import is on and the
                        ' supplier number is above 0. ExecuteScalar returns Nothing when no row
                        ' matches number and company, and only that case inserts a new pricelist.
                        Using conn = New SqlClient.SqlConnection(dsn)
                            conn.Open()
                            Dim pricelistCmd As New SqlClient.SqlCommand("select top 1 id from imported_pricelist where str_no = @str_no and int_company = @int_company", conn)
                            pricelistCmd.Parameters.AddWithValue("@str_no", priceListNoString)
                            pricelistCmd.Parameters.AddWithValue("@int_company", rs1("int_company"))
                            id = pricelistCmd.ExecuteScalar
                            If id Is Nothing Then
                                ' The new pricelist is named after the supplier's object_value
                                ' name under the article_supplier property, found by int_no. A
                                ' missing or NULL name gives an empty name. int_nodelete is always
                                ' 1 on insert.
                                Dim supplCmd As New SqlClient.SqlCommand("select top 1 object_value.str_name from object_value, object_property where int_no = @int_no and int_property = object_property.id and object_property.str_name = 'article_supplier'", conn)
                                supplCmd.Parameters.AddWithValue("@int_no", ArticleSupplierNumber)
                                Dim supplInt As Object = supplCmd.ExecuteScalar
                                Dim supplName As String = If(supplInt Is Nothing OrElse IsDBNull(supplInt), "", supplInt.ToString())
                                Dim insertPricelistCmd As New SqlClient.SqlCommand("insert into imported_pricelist (int_company, str_no, str_name, int_nodelete) values (@int_company, @str_no, @str_name, 1)", conn)
                                insertPricelistCmd.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
                                insertPricelistCmd.Parameters.AddWithValue("@str_no", priceListNoString)
                                insertPricelistCmd.Parameters.AddWithValue("@str_name", supplName)
                                insertPricelistCmd.ExecuteNonQuery()
                            End If
                            conn.Close()
                        End Using
                    End If

                    ' The cache is refilled from every article_unit value at the start of each
                    ' file. Only names not yet present are added. When two rows share a name, the
                    ' first one read keeps its number, and entries cached by earlier files are
                    ' left as they were.
                    Dim sql As String = "select int_no, str_name from object_value where int_property = (select id from object_property where str_name = 'article_unit')"
                    Using conn2 = New SqlClient.SqlConnection(dsn)
                        conn2.Open()
                        Dim cmd As New SqlClient.SqlCommand(sql, conn2)
                        Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        While reader.Read
                            Try
                                Dim unit As Object = reader("str_name")
                                Dim unitInt As Object = reader("int_no")
                                If Not unitCache.ContainsKey(unit) Then
                                    unitCache.Add(unit, unitInt)
                                End If
                            Catch ex As Exception
                                log("Error cashing units")
                            End Try
                        End While
                    End Using
                    ' Each line of the file is one article record. It is decoded with
                    ' Encoding.Default, the platform's default encoding, and parsed by the
                    ' SymbrioArticle constructor.
                    For Each line As String In File.ReadAllLines(f, System.Text.Encoding.Default)
                        Dim article As SymbrioArticle
                        Dim articleUnitNumber As Integer
                        Try
                            article = New SymbrioArticle(line)
                            ' The sales unit name selects the unit number. A cached name costs no
                            ' query. An unknown name is looked up, created if still missing, and
                            ' then cached.
                            Dim articleUnit = article.Field("SalesUnitMeasurement")
                            ' what to do with secondary unit code?
                            If unitCache.ContainsKey(articleUnit) Then
                                articleUnitNumber = unitCache(articleUnit)
                            Else
                                Using conn2 = New SqlClient.SqlConnection(dsn)
                                    conn2.Open()
                                    Dim intUnit As Integer?
                                    Try
                                        ' A name missing from the cache is first read from the
                                        ' database directly, which covers rows added after the
                                        ' cache was filled. ExecuteScalar gives Nothing when no
                                        ' row exists, which leaves intUnit without a value and
                                        ' leads to the insert.
                                        Dim getIntUnitSql = "select int_no from object_value where str_name = @str_name and int_property = (select id from object_property where str_name = 'article_unit')"
                                        Dim getIntUnitCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(getIntUnitSql, conn2)
                                        getIntUnitCmd.Parameters.AddWithValue("@str_name", articleUnit)
                                        intUnit = getIntUnitCmd.ExecuteScalar
                                        If Not intUnit.HasValue Then
                                            ' A new unit takes the next number after the current
                                            ' highest int_no under article_unit: with units 1 to 7
                                            ' present it gets 8. The remaining columns are filled
                                            ' with empty strings, 0 and the server's current time.
                                            Dim cmdText As String = "insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon, str_xmldata) values ((select id from object_property where str_name = 'article_unit'), (select max(int_no) + 1 as nextIntNo from object_value where int_property = (select id from object_property where str_name = 'article_unit')), @str_name, @str_cssclass, @int_sort, @str_parameter, @str_access, GETDATE(), @str_icon, @str_xmldata)"
                                            Dim cmdSQL As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText, conn2)
                                            Try
                                                cmdSQL.Parameters.AddWithValue("@str_name", articleUnit)
                                                cmdSQL.Parameters.AddWithValue("@str_cssclass", "")
                                                cmdSQL.Parameters.AddWithValue("@int_sort", 0)
                                                cmdSQL.Parameters.AddWithValue("@str_parameter", "")
                                                cmdSQL.Parameters.AddWithValue("@str_access", "")
                                                cmdSQL.Parameters.AddWithValue("@str_icon", "")
                                                cmdSQL.Parameters.AddWithValue("@str_xmldata", "")
                                            Catch ex As Exception
                                                log($"Error resolving next unit int number - {ex.Message}")
                                            End Try
                                            cmdSQL.ExecuteNonQuery()
                                            ' After the insert, the number is read back by name
                                            ' rather than computed, so intUnit holds whatever
                                            ' int_no the new row actually received.
                                            Dim getIntUnitSql2 = "select int_no from object_value where str_name = @str_name and int_property = (select id from object_property where str_name = 'article_unit')"
                                            Dim unitSql As SqlClient.SqlCommand = New SqlClient.SqlCommand(getIntUnitSql2, conn2)
                                            unitSql.Parameters.AddWithValue("@str_name", articleUnit)
                                            intUnit = unitSql.ExecuteScalar
                                        End If
                                    Catch ex As Exception
                                        log($"Error resolving next unit int number - {ex.Message}")
                                    End Try
                                    ' When no number was found, intUnit has no value and .Value
                                    ' throws. The outer catch logs it and nothing is cached. The
                                    ' article below is then saved with articleUnitNumber as it
                                    ' stood before this line, because a VB local declared without
                                    ' an initializer in a loop body keeps its value between
                                    ' iterations; it starts at 0.
                                    articleUnitNumber = intUnit.Value
                                End Using
                                ' Caching the resolved number means later lines with the same unit
                                ' name skip all three unit queries.
                                unitCache.Add(articleUnit, articleUnitNumber)
                            End If
                        Catch ex As Exception
                            log($"Error resolving next unit int number - {ex.Message}")
                        End Try

                        Try
                            Using ctx As New MelroroContext(dsn)
                                Dim articleNo As String = article.Field("ArticleNo")
                                ' An article is matched by number together with supplier, so the
                                ' same article number from two suppliers gives two rows.
                                ' SingleOrDefault throws if a pair already occurs twice; the catch
                                ' below logs it and that line is not saved.
                                Dim existingArticle = (From a In ctx.article
                                    Where a.str_no = articleNo And a.int_supplier = ArticleSupplierNumber).SingleOrDefault
                                If existingArticle Is Nothing Then
                                    ' New articles get the fixed int_producttype 2 and int_deleted
                                    ' 0. Descriptions pass through StripTags before toSQLstr. The
                                    ' net price becomes dec_pricebuy and the list price becomes
                                    ' dec_price.
                                    Dim newArticle As New JalraTor.Models.article With {
                                        .str_no = toSQLstr(article.Field("ArticleNo")),
                                        .str_name = toSQLstr(article.Field("ArticleName")),
                                        .str_description = toSQLstr(StripTags(article.Field("TechnicalDescription"))),
                                        .int_unit = articleUnitNumber,
                                        .int_supplier = ArticleSupplierNumber,
                                        .int_type = CInt(toSQLint(p5)),
                                        .int_category = CInt(toSQLint(defaultArticleCategoryHint)),
                                        .int_producttype = 2,
                                        .dec_pricebuy = article.Field("ArticleNetPrice"),
                                        .dec_price = article.Field("ArticlePrice"),
                                        .time_created = Date.Now(),
                                        .time_modified = Date.Now(),
                                        .int_deleted = 0
                                    }
                                    ctx.article.Add(newArticle)
                                Else
                                    ' An update rewrites name, description, unit, type, category,
                                    ' both prices and time_modified. It keeps str_no,
                                    ' int_supplier, time_created and int_deleted as stored.
                                    existingArticle.str_name = toSQLstr(article.Field("ArticleName"))
                                    existingArticle.str_description = toSQLstr(StripTags(article.Field("TechnicalDescription")))
                                    existingArticle.int_unit = articleUnitNumber
                                    existingArticle.int_type = CInt(toSQLint(p5))
                                    existingArticle.int_category = CInt(toSQLint(defaultArticleCategoryHint))
                                    existingArticle.dec_pricebuy = article.Field("ArticleNetPrice")
                                    existingArticle.dec_price = article.Field("ArticlePrice")
                                    existingArticle.time_modified = Date.Now()
                                End If
                                ' Each line uses its own context and SaveChanges call, so a
                                ' failure on one line loses only that line, and the lines before
                                ' it stay saved.
                                ctx.SaveChanges()
                            End Using
                            ' The price row is keyed by article number, pricelist number and
                            ' company. An existing row only gets its dec_price replaced; a missing
                            ' one is inserted with int_nodelete 1. Both paths use ArticlePrice,
                            ' not the net price.
                            If priceListimport Then
                                Using conn = New SqlClient.SqlConnection(dsn)
                                    conn.Open()
                                    Dim priceArticleNo As String = article.Field("ArticleNo")
                                    Dim priceCmd As New SqlClient.SqlCommand("select top 1 id from imported_price where str_no = @str_no and str_pricelist = @str_pricelist and int_company = @int_company", conn)
                                    priceCmd.Parameters.AddWithValue("@str_no", priceArticleNo)
                                    priceCmd.Parameters.AddWithValue("@str_pricelist", priceListNoString)
                                    priceCmd.Parameters.AddWithValue("@int_company", rs1("int_company"))
                                    id = priceCmd.ExecuteScalar
                                    If id Is Nothing Then
                                        Dim insertPriceCmd As New SqlClient.SqlCommand("insert into imported_price (str_pricelist, str_no, dec_price, int_company, int_nodelete) values (@str_pricelist, @str_no, @dec_price, @int_company, 1)", conn)
                                        insertPriceCmd.Parameters.AddWithValue("@str_pricelist", priceListNoString)
                                        insertPriceCmd.Parameters.AddWithValue("@str_no", priceArticleNo)
                                        insertPriceCmd.Parameters.AddWithValue("@dec_price", toSQLdec(article.Field("ArticlePrice")))
                                        insertPriceCmd.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
                                        insertPriceCmd.ExecuteNonQuery()
                                    Else
                                        Dim updatePriceCmd As New SqlClient.SqlCommand("update imported_price set dec_price = @dec_price where id = @id", conn)
                                        updatePriceCmd.Parameters.AddWithValue("@dec_price", toSQLdec(article.Field("ArticlePrice")))
                                        updatePriceCmd.Parameters.AddWithValue("@id", toSQLint(id))
                                        updatePriceCmd.ExecuteNonQuery()
                                    End If
                                    conn.Close()
                                End Using
                            End If
                        Catch ex As Exception
                            log($"Error saving to db - {ex.Message} {ex.InnerException?.Message}")
                        End Try

                        ' The sync time is touched after every article line, whether or not that
                        ' line was saved.
                        MelroroSyncHandler.UpdateSyncTime(rs1("id"))
                    Next
                Next

                ' delete the fetched file
                For Each f In symbrioArticleFiles
                    ' The local copies are deleted only after every fetched file has been
                    ' processed.
                    File.Delete(f)
                Next
                log("Symbrio import articles done")

            Case 168 ' Symbrio import invoices
                ' The event is raised before any fetching and carries the company and resource
                ' type 168.
                RaiseEvent SymbrioInvoiceImport("externalSyncImportSymbrioSupplierinvoice", New SymbrioImportEventArgs() With {.Company = rs1("int_company"), .ResourceType = 168})

                ' *************************************************************************************************
                conn = New SqlClient.SqlConnection(dsn)
                ' *************************************************************************************************
                conn.Open()

                ' Parameters 1 to 3 go to ImportSymbrioFiles and RemoveSymbrioFiles.
                ' str_parameter4 is handed to ValidateEdiFile, str_parameter5 names the PDF
                ' destination folder, and str_parameter6 set to "1" turns on debug mode.
                Dim ImportSymbrioParam1 As String = rs1("str_parameter1")
                Dim ImportSymbrioParam2 As String = rs1("str_parameter2")
                Dim ImportSymbrioParam3 As String = rs1("str_parameter3")
                Dim ImportSymbrioSupplierIdentifierRegexGroup As String = rs1("str_parameter4")
                Dim myThirdParam As String = rs1("str_parameter5") ' folder to move the imported pdf file to
                Dim debug As Boolean = rs1("str_parameter6") = "1"

                ' The PDF destination folder is created up front when one is configured, and it is
                ' checked again before each move.
                If myThirdParam <> "" Then
                    If Not Directory.Exists(myThirdParam) Then
                        Directory.CreateDirectory(myThirdParam)
                    End If
                End If

                ' Files that cannot be imported are parked under LOG_FOLDER/invoicedata/<config
                ' id>/, one folder per configuration row, so both levels are created before any
                ' file is handled.
                If Not Directory.Exists(LOG_FOLDER & "/invoicedata/") Then
                    Directory.CreateDirectory(LOG_FOLDER & "/invoicedata/")
                End If
                If Not Directory.Exists(LOG_FOLDER & "/invoicedata/" & rs1("id") & "/") Then
                    Directory.CreateDirectory(LOG_FOLDER & "/invoicedata/" & rs1("id") & "/")
                End If

                ' PDFs and XMLs are fetched as two lists. Each XML is then paired with the PDF of
                ' the same base name under TEMP_FOLDER, so the PDF list must hold paths built the
                ' same way for Contains to match.
                Dim InvoicePDFfiles As List(Of String) = ImportSymbrioFiles("Invoices_PDF", ImportSymbrioParam1, ImportSymbrioParam2, ImportSymbrioParam3, _config)
                Dim InvoiceXMLFiles As List(Of String) = ImportSymbrioFiles("Invoices_XML", ImportSymbrioParam1, ImportSymbrioParam2, ImportSymbrioParam3, _config)

                ' this is experimental - read the xml and and read whether the workorder number or project solves to currect status
                Dim supplierIdentificationInXmlFileRegex As String = ImportSymbrioSupplierIdentifierRegexGroup

                ' when resolving the xml - also resolve the pdf filename and move it... very awkward.
                For Each f As String In InvoiceXMLFiles
                    ' These stay Nothing until the PDF match succeeds and again once the file is
                    ' moved below. The catch block moves only the files identified and not moved.
                    Dim pdfFilePath = Nothing
                    Dim xmlFilePath = Nothing
                    Try
                        Dim pdffilename As String = Path.GetFileName(f)
                        ' An XML named inv_123.xml looks for TEMP_FOLDER & "inv_123.pdf" in the
                        ' PDF list. Without a match, the XML is skipped and stays both in the
                        ' local folder and on the server.
                        Dim pdfFile = $"{TEMP_FOLDER}{Path.GetFileNameWithoutExtension(f)}.pdf"
                        If Not InvoicePDFfiles.Contains(pdfFile) Then
                            Continue For
                        End If
                        pdfFilePath = pdfFile
                        xmlFilePath = f
                        ' if import with debug then do not edi import the file
                        If Not debug Then
                            ' With debug on, everything from here to the end of the If is skipped,
                            ' but both files are still filed and removed from the server as if
                            ' they had been imported.
                            Dim SupplierIdentificationInXmlFile As String = ""

                            Dim _xml As String = File.ReadAllText(xmlFilePath)
                            Dim xdoc As XDocument = XDocument.Parse(_xml)
                            Dim invoicein = SymbrioExtInvoice.FromXml(xdoc)

                            ' Head and Lines are lazy Descendants queries in the invoice
                            ' namespace. Lines is only enumerated when InsertLines consumes it.
                            Dim Routing = xdoc.Root.Descendants(XName.Get("Routing", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))
                            Dim Head = xdoc.Root.Descendants(XName.Get("InvoiceHead", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))
                            Dim Lines = xdoc.Root.Descendants(XName.Get("InvoiceLine", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

                            ' VB's Value on a sequence returns the text of the first
                            ' SupplierIdentification element, or Nothing when there is none.
                            Dim supplierIdentificationNumber = xdoc.Descendants(XName.Get("SupplierIdentification", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value
                            ' Here the supplier is resolved by the symbrioSupplierIdentification
                            ' key, not the key the article import uses, and no supplier is
                            ' created. A result of 0 sends both files to the parking folder.
                            Dim ArticleSupplierNumber As Integer = MelroroEdiImport.ResolveArticleSupplierNumber("symbrioSupplierIdentification", supplierIdentificationNumber)
                            If ArticleSupplierNumber = False Or ArticleSupplierNumber = Nothing Then
                                ' supplier is vital
                                ' add the file to the invoicedata folder
                                Dim xmlStackFile As Object = xmlFilePath
                                ' A parked file gets a counter when its name is taken: inv.xml,
                                ' then inv_1.xml, inv_2.xml and so on, so earlier parked copies
                                ' are not overwritten. The PDF follows the same scheme, and the
                                ' server copies stay in place.
                                Dim toFilePath As String = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", Path.GetFileName(CType(xmlFilePath, String)))
                                Dim version As Integer = 0
                                While File.Exists(toFilePath)
                                    version += 1
                                    toFilePath = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", $"{Path.GetFileNameWithoutExtension(xmlFilePath)}_{version}{Path.GetExtension(xmlFilePath)}")
                                End While
                                File.Move(xmlStackFile, toFilePath)
                                Dim sourceFile = pdfFilePath
                                Dim toFilePath2 As String = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", Path.GetFileName(pdfFilePath))
                                Dim version2 As Integer = 0
                                While File.Exists(toFilePath2)
                                    version2 += 1
                                    toFilePath2 = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", $"{Path.GetFileNameWithoutExtension(pdfFilePath)}_{version2}{Path.GetExtension(pdfFilePath)}")
                                End While
                                File.Move(sourceFile, toFilePath2)
                                log($"Error on Edi import: Can not find supplier name for invoice with xml {_xml}")
                                ' Continue For leaves without entering the catch, so the two paths
                                ' that are still set cause no second move.
                                Continue For
                            End If

                            ' Head(0) throws when no InvoiceHead exists, which lands in the outer
                            ' catch and parks both files. WorkOrderNo may hold a work order id or
                            ' a project number; the code below tries them in that order.
                            Dim WorkorderNo As String = Head(0).Descendants(XName.Get("WorkOrderNo", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value
                            ' let's find out if this WorkOrderNo is CWN or and id
                            Dim WorkorderId As Integer = 0
                            Dim Project0 As Integer = 0
                            Dim Project1 As Integer = 0
                            Dim Project2 As Integer = 0
                            Try
                                Dim intWorkorderId As String
                                Dim rt As String = ""
                                ' Splitting on every non-digit leaves the digit runs plus empty
                                ' pieces: "AO 1234/5" gives "", "", "", "1234", "5". The first
                                ' piece accepted by isWorkorder is taken as the work order id.
                                Dim regexLibrary As String() = Regex.Split(WorkorderNo, "[^\d]")
                                ' First if another split based regex on projektnummer
                                intWorkorderId = regexLibrary.FirstOrDefault(Function(s) isWorkorder(s))
                                If IsNothing(intWorkorderId) Then
                                    ' then look for a workorder number in CWN
                                    Dim _projectPartRegexLibrary As String() = Regex.Split(WorkorderNo, "[^\d]")
                                    ' First if another split based regex on projektnummer
                                    rt = _projectPartRegexLibrary.FirstOrDefault(Function(s) isProject(s))
                                    If Not IsNothing(rt) Then
                                        Project0 = getProjectSegments(rt, 0)
                                        Project1 = getProjectSegments(rt, 1)
                                        Project2 = getProjectSegments(rt, 2)
                                    End If
                                Else
                                    ' A work order id is accepted only while its status is neither
                                    ' _Fakturerad nor _Avbruten, and that work order then supplies
                                    ' the id and all three project numbers. With no such row, wo
                                    ' is Nothing and reading wo.id throws. The catch logs it and
                                    ' every value stays 0.
                                    Using ctx As New MelroroContext(dsn)
                                        Dim wo = (From w In ctx.workorderview
                                            Where w.id = intWorkorderId And w.int_status <> woStatus._Fakturerad And w.int_status <> woStatus._Avbruten).FirstOrDefault
                                        WorkorderId = wo.id
                                        Project0 = wo.int_project0
                                        Project1 = wo.int_project1
                                        Project2 = wo.int_project2
                                    End Using
                                End If
                            Catch ex As Exception
                                log($"Error searching for workorder/project {ex.Message} - {ex.InnerException?.Message}")
                            End Try

                            supplierIdentificationInXmlFile = supplierIdentificationNumber

                            Dim head1 As New SymbrioInvoiceEdiHeader
                            ' Only a file accepted by ValidateEdiFile is written. The work order
                            ' is set when one was found. The project is set only when all three
                            ' segments are positive, so a partial project is dropped.
                            If MelroroEdiImport.ValidateEdiFile(f, supplierIdentificationInXmlFileRegex, supplierIdentificationInXmlFile, head1, True) Then
                                If WorkorderId > 0 Then
                                    head1.WorkorderId = WorkorderId
                                End If
                                If Project0 > 0 And Project1 > 0 And Project2 > 0 Then
                                    head1.Project0 = Project0
                                    head1.Project1 = Project1
                                    head1.Project2 = Project2
                                End If

                                ' The header is inserted on the shared conn before its lines, and
                                ' UpdatePrices receives head1.Id afterwards. Keep these three
                                ' calls in this order.
                                head1.ArticleSupplierNumber = ArticleSupplierNumber
                                head1.Insert(conn)

                                head1.InsertLines(conn, Lines.Select(Function(line) New SymbrioInvoiceEdiRow(line)))

                                MelroroEdiImport.UpdatePrices(head1.Id)
                            End If
                        End If

                        ' From here on the file counts as handled. The XML goes to the history
                        ' folder, and xmlFilePath is cleared so a later failure does not try to
                        ' park it again.
                        MelroroEdiImport.MoveFileToHistoryFolder(f)
                        xmlFilePath = Nothing
                        ' Without a configured folder, the PDF also goes to history. Otherwise it
                        ' is moved into that folder, and on a name clash a new GUID is appended
                        ' directly before the extension, so inv.pdf becomes inv<guid>.pdf.
                        If myThirdParam = "" Then
                            MelroroEdiImport.MoveFileToHistoryFolder(pdfFile)
                        Else
                            If Not Directory.Exists(myThirdParam) Then
                                Directory.CreateDirectory(myThirdParam)
                            End If
                            Dim sourcePdfFile As String = Path.GetFullPath(pdfFile)
                            Dim targetPdfFile As String = Path.Combine(myThirdParam, Path.GetFileName(pdfFile))
                            If File.Exists(targetPdfFile) Then
                                targetPdfFile = Path.Combine(myThirdParam, Path.GetFileNameWithoutExtension(targetPdfFile) & System.Guid.NewGuid().ToString() & Path.GetExtension(targetPdfFile))
                            End If
                            File.Move(sourcePdfFile, targetPdfFile)
                        End If
                        pdfFilePath = Nothing
                        ' Server copies are removed only after both local moves succeeded. Any
                        ' exception above keeps them on the server and parks the local copies
                        ' not yet moved instead.
                        RemoveSymbrioFiles("Invoices_XML", Path.GetFileName(f), ImportSymbrioParam1, ImportSymbrioParam2, ImportSymbrioParam3)
                        RemoveSymbrioFiles("Invoices_PDF", Path.GetFileName(pdfFile), ImportSymbrioParam1, ImportSymbrioParam2, ImportSymbrioParam3)

                        ' The sync time is updated once for each XML and PDF pair that completes.
                        MelroroSyncHandler.UpdateSyncTime(rs1("id"))
                    Catch ex As Exception
                        ' Parking uses the same counter naming as the unknown-supplier branch. If
                        ' RemoveSymbrioFiles fails, both paths are already cleared, so nothing is
                        ' parked; the local files are then already in history or the target
                        ' folder, and the server copies remain.
                        log($"Error on importing edi invoices from symbrio, files are moved to logfolder/invoicedata folder: {ex.Message}")
                        If xmlFilePath IsNot Nothing Then
                            Dim xmlStackFile As Object = xmlFilePath
                            Dim toFilePath As String = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", Path.GetFileName(CType(xmlFilePath, String)))
                            Dim version As Integer = 0
                            While File.Exists(toFilePath)
                                version += 1
                                toFilePath = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", $"{Path.GetFileNameWithoutExtension(xmlFilePath)}_{version}{Path.GetExtension(xmlFilePath)}")
                            End While
                            File.Move(xmlStackFile, toFilePath)
                        End If
                        If pdfFilePath IsNot Nothing Then
                            Dim sourceFile = pdfFilePath
                            Dim toFilePath As String = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", Path.GetFileName(CType(pdfFilePath, String)))
                            Dim version As Integer = 0
                            While File.Exists(toFilePath)
                                version += 1
                                toFilePath = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", $"{Path.GetFileNameWithoutExtension(pdfFilePath)}_{version}{Path.GetExtension(pdfFilePath)}")
                            End While
                            File.Move(sourceFile, toFilePath)
                        End If
                    End Try
                Next

            Case 220 ' Symbrio EDI Order Import
                ' Order import follows the invoice import without PDFs. Orders come from one
                ' configured server folder, use SymbrioOrderEdiHeader and SymbrioOrderEdiRow, and
                ' take their reference from AccountRef.
                RaiseEvent SymbrioInvoiceImport("externalSyncImportSymbrioOrder", New SymbrioImportEventArgs() With {.Company = rs1("int_company"), .ResourceType = 220})

                ' *************************************************************************************************
                conn = New SqlClient.SqlConnection(dsn)
                ' *************************************************************************************************
                conn.Open()

                ' Parameter 1 is the base location joined with str_parameter5, parameters 2 and 3
                ' are passed through, and str_parameter4 goes to ValidateEdiFile.
                Dim ImportSymbrioParam1 As String = rs1("str_parameter1")
                Dim ImportSymbrioParam2 As String = rs1("str_parameter2")
                Dim ImportSymbrioParam3 As String = rs1("str_parameter3")
                Dim ImportSymbrioSupplierIdentifierRegexGroup As String = rs1("str_parameter4")
                Dim myThirdParam As String = rs1("str_parameter5") ' folder on the Symbrio server to fetch the order files from

                If Not Directory.Exists(LOG_FOLDER & "/invoicedata/") Then
                    Directory.CreateDirectory(LOG_FOLDER & "/invoicedata/")
                End If
                If Not Directory.Exists(LOG_FOLDER & "/invoicedata/" & rs1("id") & "/") Then
                    Directory.CreateDirectory(LOG_FOLDER & "/invoicedata/" & rs1("id") & "/")
                End If

                ' A slash is added to the base only when neither side has one at the join: "base"
                ' and "orders" give "base/" and "orders". "base/" or "/orders" leave the base as
                ' it is.
                If Not ImportSymbrioParam1.EndsWith("/") And Not myThirdParam.StartsWith("/") Then ImportSymbrioParam1 += "/"

                Dim OrderXMLfiles As List(Of String) = ImportSymbrioFilesFromFolder(ImportSymbrioParam1, myThirdParam, ImportSymbrioParam2, ImportSymbrioParam3, _config)

                ' this is experimental - read the xml and and read whether the workorder number or project solves to currect status
                Dim supplierIdentificationInXmlFileRegex As String = ImportSymbrioSupplierIdentifierRegexGroup

                For Each f As String In OrderXMLfiles
                    ' Only the XML path is tracked, because no PDF is paired with an order.
                    Dim xmlFilePath = Nothing
                    Try
                        Dim xmlfilename As String = Path.GetFileName(f)
                        xmlFilePath = f

                        Dim SupplierIdentificationInXmlFile As String = ""

                        Dim _xml As String = File.ReadAllText(xmlFilePath)
                        Dim xdoc As XDocument = XDocument.Parse(_xml)
                        Dim invoicein = SymbrioExtInvoice.FromXml(xdoc)

                        Dim Routing = xdoc.Root.Descendants(XName.Get("Routing", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))
                        Dim Head = xdoc.Root.Descendants(XName.Get("InvoiceHead", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))
                        Dim Lines = xdoc.Root.Descendants(XName.Get("InvoiceLine", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

                        Dim supplierIdentificationNumber = xdoc.Descendants(XName.Get("SupplierIdentification", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value
                        Dim ArticleSupplierNumber As Integer = MelroroEdiImport.ResolveArticleSupplierNumber("symbrioSupplierIdentification", supplierIdentificationNumber)
                        ' An unknown supplier parks only the XML under invoicedata/<config id>,
                        ' using the counter naming, and leaves the server copy in place.
                        If ArticleSupplierNumber = False Or ArticleSupplierNumber = Nothing Then
                            ' supplier is vital
                            ' add the file to the invoicedata folder
                            Dim xmlStackFile As Object = xmlFilePath
                            Dim toFilePath As String = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", Path.GetFileName(CType(xmlFilePath, String)))
                            Dim version As Integer = 0
                            While File.Exists(toFilePath)
                                version += 1
                                toFilePath = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", $"{Path.GetFileNameWithoutExtension(xmlFilePath)}_{version}{Path.GetExtension(xmlFilePath)}")
                            End While
                            File.Move(xmlStackFile, toFilePath)
                            log($"Error on Edi import: Can not find supplier name for invoice with xml {_xml}")
                            Continue For
                        End If

                        ' The first AccountRef in the first InvoiceHead plays the role that
                        ' WorkOrderNo has for invoices. A missing element throws, and the catch
                        ' parks the file.
                        Dim WorkorderNo As String = Head(0).Descendants(XName.Get("AccountRef", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))(0).Value
                        ' let's find out if this WorkOrderNo is CWN or and id
                        Dim WorkorderId As Integer = 0
                        Dim Project0 As Integer = 0
                        Dim Project1 As Integer = 0
                        Dim Project2 As Integer = 0
                        Try
                            Dim intWorkorderId As String
                            Dim rt As String = ""
                            ' This is the same work order, then project, search as for invoices,
                            ' and it leaves everything at 0 when no open work order matches.
                            Dim regexLibrary As String() = Regex.Split(WorkorderNo, "[^\d]")
                            ' First if another split based regex on projektnummer
                            intWorkorderId = regexLibrary.FirstOrDefault(Function(s) isWorkorder(s))
                            If IsNothing(intWorkorderId) Then
                                ' then look for a workorder number in CWN
                                Dim _projectPartRegexLibrary As String() = Regex.Split(WorkorderNo, "[^\d]")
                                ' First if another split based regex on projektnummer
                                rt = _projectPartRegexLibrary.FirstOrDefault(Function(s) isProject(s))
                                If Not IsNothing(rt) Then
                                    Project0 = getProjectSegments(rt, 0)
                                    Project1 = getProjectSegments(rt, 1)
                                    Project2 = getProjectSegments(rt, 2)
                                End If
                            Else
                                Using ctx As New MelroroContext(dsn)
                                    Dim wo = (From w In ctx.workorderview
                                        Where w.id = intWorkorderId And w.int_status <> woStatus._Fakturerad And w.int_status <> woStatus._Avbruten).FirstOrDefault
                                    WorkorderId = wo.id
                                    Project0 = wo.int_project0
                                    Project1 = wo.int_project1
                                    Project2 = wo.int_project2
                                End Using
                            End If
                        Catch ex As Exception
                            log($"Error searching for workorder/project {ex.Message} - {ex.InnerException?.Message}")
                        End Try

                        supplierIdentificationInXmlFile = supplierIdentificationNumber

                        Dim head1 As New SymbrioOrderEdiHeader
                        ' A validated order is written like an invoice: header, then lines, then
                        ' the price update, all on the shared conn.
                        If MelroroEdiImport.ValidateEdiFile(f, supplierIdentificationInXmlFileRegex, supplierIdentificationInXmlFile, head1, True) Then
                            If WorkorderId > 0 Then
                                head1.WorkorderId = WorkorderId
                            End If
                            If Project0 > 0 And Project1 > 0 And Project2 > 0 Then
                                head1.Project0 = Project0
                                head1.Project1 = Project1
                                head1.Project2 = Project2
                            End If

                            head1.ArticleSupplierNumber = ArticleSupplierNumber
                            head1.Insert(conn)

                            head1.InsertLines(conn, Lines.Select(Function(line) New SymbrioOrderEdiRow(line)))

                            MelroroEdiImport.UpdatePrices(head1.Id)
                        End If

                        ' After the history move, the server copy is deleted from the
                        ' PurchaserOrder location, identified by file name only.
                        MelroroEdiImport.MoveFileToHistoryFolder(f)
                        xmlFilePath = Nothing
                        RemoveSymbrioFiles("PurchaserOrder", Path.GetFileName(f), ImportSymbrioParam1, ImportSymbrioParam2, ImportSymbrioParam3)

                        MelroroSyncHandler.UpdateSyncTime(rs1("id"))
                    Catch ex As Exception
                        ' The catch parks the XML only if it has not reached history yet.
                        log($"Error on importing edi invoices from symbrio, files are moved to logfolder/invoicedata folder: {ex.Message}")
                        If xmlFilePath IsNot Nothing Then
                            Dim xmlStackFile As Object = xmlFilePath
                            Dim toFilePath As String = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", Path.GetFileName(CType(xmlFilePath, String)))
                            Dim version As Integer = 0
                            While File.Exists(toFilePath)
                                version += 1
                                toFilePath = Path.Combine($"{LOG_FOLDER}/invoicedata/{rs1("id")}", $"{Path.GetFileNameWithoutExtension(xmlFilePath)}_{version}{Path.GetExtension(xmlFilePath)}")
                            End While
                            File.Move(xmlStackFile, toFilePath)
                        End If
                    End Try
                Next

            ' Resource type 164 matches but performs no work.
            Case 164

            ' The project export takes up to 30 projects changed since the stored time_sync
            ' boundary. For each it writes a main project file, a project file and, for inactive
            ' projects, one file per work order, uploads them, and finally stores the new
            ' boundary.
            Case 165 ' Symbrio Main Project Export
                Dim lastProjectExportTime As Date
                RaiseEvent SymbrioMainProjectExport("externalSyncExportSymbrioProject", New SymbrioExportEventArgs() With {.Company = rs1("int_company"), .ResourceType = 165})

                ' remove old files in export folder
                RemoveOldExportFiles()

                ' Parameters 1 to 3 go to ExportSymbrioFile. str_parameter4 becomes CompanyCode
                ' and str_parameter5 becomes the routing DestinationValue in every exported file.
                Dim ExportSymbrioParam1 As String = rs1("str_parameter1")
                Dim ExportSymbrioParam2 As String = rs1("str_parameter2")
                Dim ExportSymbrioParam3 As String = rs1("str_parameter3")
                Dim ExportSymbrioParam4 As String = rs1("str_parameter4")
                Dim ExportSymbrioParam5 As String = rs1("str_parameter5")

                ' track the projects exported 
                lastProjectExportTime = New Date(0)
                Dim last_run = rs1("time_lastrun")
                Dim not_activated As Boolean = rs1("int_status") = 2
                ' The stored time_sync is the lower bound only when it is set and int_status is
                ' not 2. Otherwise the bound stays New Date(0), which equals Date.MinValue, so
                ' every project with a modification time qualifies.
                Dim reset_sync As Boolean = Not IsDBNull(rs1("time_sync")) And Not not_activated
                If reset_sync Then
                    ' there is a reset time for the config, read as a date to keep its milliseconds
                    lastProjectExportTime = rs1("time_sync")
                End If
                ' - note that sort order must be as it is - important!
                Using ctx As New MelroroContext(dsn)
                    ' The query takes projects of this company with a status other than 5 and a
                    ' modification time strictly after the bound, oldest first, at most 30.
                    ' Because each processed project moves the boundary to its own time, ascending
                    ' order leaves the boundary on the newest time of the batch, and the rest are
                    ' picked up by later runs.
                    Dim companyId As Integer = toSQLint(rs1("int_company"))
                    ' limit the number of projects in each round
                    Dim projectList As List(Of JalraTor.Models.project) = (From p In ctx.project
                        Where p.int_company = companyId
                        Where p.int_status <> 5
                        Where p.time_modified <> Nothing
                        Where p.time_modified > lastProjectExportTime
                        Order By p.time_modified).Take(30).ToList

                    ' The boundary starts at the lower bound, so an empty batch writes the old
                    ' value back unchanged.
                    Dim nextProjectExportBoundary As Date? = lastProjectExportTime

                    ' loop through the projects and create the export files
                    For Each project As JalraTor.Models.project In projectList
                        log("Process project id = " & project.id)
                        ' create the main export
                        'Export file name HuvudProjekt_<id>-<Guid>.xml
                        'Export file name Projekt_<int_project0>-<Guid>.xml
                        'Export file name Projekt_<int_parent>-<int id>-<Guid>.xml

                        Dim Guid As String = System.Guid.NewGuid.ToString
                        ' One GUID goes into the name of every file written for this project and
                        ' is later given to GetFilesToExport to collect those files for upload.
                        Dim SymbrioMainProjectOut = New SymbrioMainProjectIn

                        Dim SMPRouting As New SymbrioRouting
                        Dim SMProject As New SymbrioMainProject()

                        ' getProjectString builds one string from the three project segments. It
                        ' serves as main project number, main project name and project number in
                        ' every file of this project.
                        Dim mainProjectString As String = getProjectString(project.int_project0, project.int_project1, project.int_project2)
                        ' Both routing ends use type ZZ. The source value is a fixed literal and
                        ' the destination comes from str_parameter5.
                        SMPRouting.DestinationType = "ZZ"
                        SMPRouting.DestinationValue = ExportSymbrioParam5
                        SMPRouting.SourceType = "ZZ"
                        SMPRouting.SourceValue = "MELRORO"

                        ' Active is 1 only for status _Aktiv; every other status exports 0.
                        Dim Active As Boolean? = project.int_status = ProjectStatus._Aktiv

                        SMProject.CompanyCode = ExportSymbrioParam4
                        SMProject.DivisionCode = IIf(IsDBNull(project.int_project1), "", project.int_project1)
                        SMProject.MainProjectNo = mainProjectString
                        SMProject.MainProjectName = mainProjectString
                        SMProject.PlCode = project.int_manager
                        SMProject.Active = IIf(Active, 1, 0)
                        ' ActiveStart is the creation date formatted yyyy-MM-dd.
                        SMProject.ActiveStart = IIf(IsDBNull(project.time_created), "", project.time_created?.Date.ToString("yyyy-MM-dd"))
                        ' time_end is a string here. Longer values keep their first ten
                        ' characters, the length of a yyyy-MM-dd date, and shorter ones are sent
                        ' unchanged.
                        If project.time_end.Length >= 10 Then
                            SMProject.ActiveEnd = project.time_end.Substring(0, 10)
                        Else
                            SMProject.ActiveEnd = project.time_end
                        End If

                        SymbrioMainProjectOut.Routing = SMPRouting
                        SymbrioMainProjectOut.MainProject = SMProject

                        Try
                            ' A failed write is only logged. The upload step below then simply
                            ' finds no file with that name prefix.
                            SymbrioMainProjectOut.ToXmlFile($"HuvudProjekt_{mainProjectString}-{Guid}")
                        Catch ex As Exception
                            log($"Error in Symbrio main project export on creatign xml file whith {ExportSymbrioParam1}, {ExportSymbrioParam2}, {ExportSymbrioParam3}, {ExportSymbrioParam4}")
                            log(ex.Message)
                        End Try

                        ' create the po export
                        Dim SymbrioProjectOut = New SymbrioProjectIn

                        Dim POrouting As New SymbrioRouting
                        Dim POproject As New SymbrioProject()

                        POrouting.DestinationType = "ZZ"
                        POrouting.DestinationValue = ExportSymbrioParam5
                        POrouting.SourceType = "ZZ"
                        POrouting.SourceValue = "MELRORO"

                        Active = project.int_status = ProjectStatus._Aktiv

                        POproject.CompanyCode = ExportSymbrioParam4
                        POproject.DivisionCode = IIf(IsDBNull(project.int_project1), "", project.int_project1)
                        ' The project file repeats the main project string as both the main
                        ' project number and the project number, and takes its name from
                        ' str_workingsite.
                        Dim projectString As String = mainProjectString
                        POproject.MainProjectNo = projectString
                        POproject.ProjectNo = projectString
                        POproject.ProjectName = project.str_workingsite
                        POproject.PlCode = project.int_manager
                        POproject.Active = IIf(Active, 1, 0)
                        POproject.ActiveStart = IIf(IsDBNull(project.time_created), "", project.time_created?.ToString("yyyy-MM-dd"))
                        If project.time_end.Length >= 10 Then
                            POproject.ActiveEnd = project.time_end.Substring(0, 10)
                        Else
                            POproject.ActiveEnd = project.time_end
                        End If

                        ' An inactive project also exports each of its work orders with Active 0.
                        ' They are matched on company and all three project segments and named
                        ' AO_<work order id>_<project string>-<GUID>.
                        Dim delConfirm As Boolean? = Active
                        If Not delConfirm Then
                            Dim wos = (From w In ctx.workorder
                                Where w.int_company = companyId
                                Where w.int_project0 = project.int_project0 And w.int_project1 = project.int_project1 And w.int_project2 = project.int_project2).ToList
                            For Each w As JalraTor.Models.workorder In wos
                                Dim SymbrioWorkorderOut = New SymbrioProjectIn
                                Dim POrouting2 As New SymbrioRouting
                                Dim POproject2 As New SymbrioProject()
                                POrouting2.DestinationType = "ZZ"
                                POrouting2.DestinationValue = ExportSymbrioParam5
                                POrouting2.SourceType = "ZZ"
                                POrouting2.SourceValue = "MELRORO"

                                POproject2.CompanyCode = ExportSymbrioParam4
                                POproject2.DivisionCode = IIf(IsDBNull(w.int_project1), "", w.int_project1)
                                POproject2.MainProjectNo = mainProjectString
                                POproject2.ProjectNo = w.id
                                POproject2.ProjectName = w.str_workingsite
                                POproject2.PlCode = w.int_manager
                                POproject2.Active = 0
                                POproject2.ActiveStart = IIf(IsDBNull(w.time_created), "", w.time_created?.ToString("yyyy-MM-dd"))
                                If w.time_end.Length >= 10 Then
                                    POproject2.ActiveEnd = w.time_end.Substring(0, 10)
                                Else
                                    POproject2.ActiveEnd = w.time_end
                                End If

                                SymbrioWorkorderOut.Routing = POrouting2
                                SymbrioWorkorderOut.Project = POproject2

                                Try
                                    SymbrioWorkorderOut.ToXmlFile($"AO_{w.id}_{mainProjectString}-{Guid}")
                                Catch ex As Exception
                                    log($"Error in Symbrio workorder export on creatign xml file whith {ExportSymbrioParam1}, {ExportSymbrioParam2}, {ExportSymbrioParam3}, {ExportSymbrioParam4}")
                                    log(ex.Message)
                                End Try
                            Next
                        End If

                        SymbrioProjectOut.Routing = POrouting
                        SymbrioProjectOut.Project = POproject

                        Try
                            SymbrioProjectOut.ToXmlFile($"Projekt_{mainProjectString}-{Guid}")
                        Catch ex As Exception
                            log($"Error in Symbrio project export on creatign xml file whith {ExportSymbrioParam1}, {ExportSymbrioParam2}, {ExportSymbrioParam3}, {ExportSymbrioParam4}")
                            log(ex.Message)
                        End Try

                        ' export the main project and project to Symbrio ftp
                        Try
                            ' The upload order is fixed: the HuvudProjekt file, a 2000 ms pause,
                            ' the Projekt file, another pause, then every AO file. The prefix
                            ' match uses the file name only, and HuvudProjekt names do not start
                            ' with Projekt, so the two finds cannot pick the same file.
                            Dim _exportFiles As String() = GetFilesToExport(Guid)
                            ' find the Huvudprojektfil
                            Dim mainProjFile As String = Array.Find(_exportFiles, Function(s As String) IO.Path.GetFileName(s).StartsWith("HuvudProjekt"))
                            ' find the projektfil
                            Dim ProjFile As String = Array.Find(_exportFiles, Function(s As String) IO.Path.GetFileName(s).StartsWith("Projekt"))
                            ' find any arbetsorderfiler
                            Dim projAO As String() = Array.FindAll(_exportFiles, Function(s As String) IO.Path.GetFileName(s).StartsWith("AO"))

                            ExportSymbrioFile(mainProjFile, ExportSymbrioParam1, ExportSymbrioParam2, ExportSymbrioParam3, "Incoming")
                            System.Threading.Thread.Sleep(2000)
                            ExportSymbrioFile(ProjFile, ExportSymbrioParam1, ExportSymbrioParam2, ExportSymbrioParam3, "Incoming")
                            System.Threading.Thread.Sleep(2000)
                            For Each f In projAO
                                ExportSymbrioFile(f, ExportSymbrioParam1, ExportSymbrioParam2, ExportSymbrioParam3, "Incoming")
                            Next
                        Catch ex As Exception
                            log($"Error in Symbrio project export on export to Symbrio ftp server whith {ExportSymbrioParam1}, {ExportSymbrioParam2}, {ExportSymbrioParam3}, {ExportSymbrioParam4}")
                            log($"Error message: {ex.Message} with inner exception {ex.InnerException?.Message}, {ex.StackTrace}")
                        End Try

                        ' The next run starts just after this project's modification time, so a
                        ' project modified later in the same second is taken then. The boundary
                        ' advances for every project in the batch, whether its upload above
                        ' succeeded or only logged an error.
                        nextProjectExportBoundary = project.time_modified

                        ' update the symbrio config table with time_sync
                        MelroroSyncHandler.UpdateSyncTime(rs1("id"))
                    Next

                    ' A boundary still at Date.MinValue means no project was processed and no
                    ' stored time existed, so Nothing is written instead of that minimum date.
                    ' Otherwise the newest exported modification time, or the unchanged old bound,
                    ' is stored.
                    nextProjectExportBoundary = IIf(nextProjectExportBoundary = Date.MinValue, Nothing, nextProjectExportBoundary)

                    ' update time_sync for project
                    Try
                        ' The boundary is written with direct SQL through the same context, after
                        ' UpdateSyncTime has already run once for each project.
                        ctx.Database.ExecuteSqlCommand("update external_sync_config set time_sync = {0} where id = {1}", nextProjectExportBoundary, rs1("id"))
                    Catch ex As Exception
                        log($"Error in Symbrio project export on updating external_sync_config time_sync")
                        log(ex.Message)
                    End Try

                End Using

            ' The work order export takes up to 30 work orders changed since the stored boundary
            ' and sends each one as its main project file and its own AO file.
            Case 166 ' Symbrio Workorder Export
                Dim lastWorkorderExportTime As Date
                RaiseEvent SymbrioMainProjectExport("externalSyncExportSymbrioWorkorder", New SymbrioExportEventArgs() With {.Company = rs1("int_company"), .ResourceType = 166})

                ' remove old files in export folder
                RemoveOldExportFiles()

                Dim ExportSymbrioParam1 As String = rs1("str_parameter1")
                Dim ExportSymbrioParam2 As String = rs1("str_parameter2")
                Dim ExportSymbrioParam3 As String = rs1("str_parameter3")
                Dim ExportSymbrioParam4 As String = rs1("str_parameter4")
                Dim ExportSymbrioParam5 As String = rs1("str_parameter5")

                ' track the workorder exported 
                lastWorkorderExportTime = New Date(0)
                Dim last_run = rs1("time_lastrun")
                Dim not_activated As Boolean = rs1("int_status") = 2
                ' The same lower-bound rule applies as in the project export: use time_sync only
                ' when it is set and int_status is not 2, otherwise Date.MinValue.
                Dim reset_sync As Boolean = Not IsDBNull(rs1("time_sync")) And Not not_activated
                If reset_sync Then
                    ' there is a reset time for the config, read as a date to keep its milliseconds
                    lastWorkorderExportTime = rs1("time_sync")
                End If
                ' note that sort order must be as it is - important!
                Using ctx As New MelroroContext(dsn)
                    ' Unlike projects, work orders are not filtered by status. The query is built
                    ' lazily and runs only at ToList below.
                    Dim companyId As Integer = toSQLint(rs1("int_company"))
                    Dim rows As IQueryable(Of JalraTor.Models.workorder) = (From w In ctx.workorder
                        Where w.int_company = companyId
                        Where w.time_modified <> Nothing
                        Where w.time_modified > lastWorkorderExportTime
                        Order By w.time_modified).Take(30)

                    ' limit the number of projects in each round
                    Dim nextWOExportBoundary As Date? = lastWorkorderExportTime
                    Dim WOlist As New List(Of JalraTor.Models.workorder)
                    ' A failed query is logged and leaves an empty list. No files are then made
                    ' and the old bound is written back.
                    Try
                        WOlist = rows.ToList
                    Catch ex As Exception
                        log("Error in Symbrio workorder export on fetching workorders")
                    End Try

                    ' loop through the workorders and create the export files
                    For Each wo As JalraTor.Models.workorder In WOlist
                        log("Process workorder id = " & wo.id)

                        ' The boundary advances before the main project check, so a work order
                        ' without a matching project is skipped for good.
                        nextWOExportBoundary = wo.time_modified
                        ' create the main export
                        'Export file name HuvudProjekt_<id>-<Guid>.xml
                        'Export file name Projekt_<int_project0>-<Guid>.xml
                        'Export file name Projekt_<int_parent>-<int id>-<Guid>.xml

                        Dim mainProjectEntity As List(Of JalraTor.Models.project)
                        ' The project is matched on all three segments. If ToList throws, the
                        ' inner catch logs it and mainProjectEntity stays Nothing, so the Count
                        ' check throws into the outer catch, which logs again and skips the work
                        ' order. An empty list skips it without logging.
                        Try
                            ' let's check if wo points to a main project in project table
                            Dim mainProjectQuery = From p In ctx.project
                                Where p.int_project0 = wo.int_project0 And p.int_project1 = wo.int_project1 And p.int_project2 = wo.int_project2
                            Try
                                mainProjectEntity = mainProjectQuery.ToList
                            Catch ex As Exception
                                log(ex.Message)
                            End Try
                            If mainProjectEntity.Count = 0 Then
                                Continue For
                            End If
                        Catch ex As Exception
                            log("Error in Symbrio workorder export on fetching reference to main project")
                            log(ex.Message)
                            Continue For
                        End Try

                        Dim AOGuid As String = System.Guid.NewGuid.ToString
                        Dim AOmainProjectString As String = getProjectString(wo.int_project0, wo.int_project1, wo.int_project2)
                        ' When several projects match, the first one returned supplies the main
                        ' project fields.
                        Dim m As JalraTor.Models.project = mainProjectEntity.First

                        Dim SymbrioMainProjectOut = New SymbrioMainProjectIn

                        Dim SMPRouting As New SymbrioRouting
                        Dim SMProject As New SymbrioMainProject()

                        SMPRouting.DestinationType = "ZZ"
                        SMPRouting.DestinationValue = ExportSymbrioParam5
                        SMPRouting.SourceType = "ZZ"
                        SMPRouting.SourceValue = "MELRORO"

                        ' The main project's Active flag comes from the project's status, not from
                        ' the work order's.
                        Dim Active As Boolean? = m.int_status = ProjectStatus._Aktiv

                        SMProject.CompanyCode = ExportSymbrioParam4
                        SMProject.DivisionCode = IIf(IsDBNull(m.int_project1), "", m.int_project1)
                        SMProject.MainProjectNo = AOmainProjectString
                        SMProject.MainProjectName = AOmainProjectString
                        SMProject.PlCode = m.int_manager
                        SMProject.Active = IIf(Active, 1, 0)
                        SMProject.ActiveStart = IIf(IsDBNull(m.time_created), "", m.time_created?.Date.ToString("yyyy-MM-dd"))
                        If m.time_end.Length >= 10 Then
                            SMProject.ActiveEnd = m.time_end.Substring(0, 10)
                        Else
                            SMProject.ActiveEnd = m.time_end
                        End If

                        SymbrioMainProjectOut.Routing = SMPRouting
                        SymbrioMainProjectOut.MainProject = SMProject

                        Try
                            SymbrioMainProjectOut.ToXmlFile($"HuvudProjekt_{AOmainProjectString}-{AOGuid}")
                        Catch ex As Exception
                            log($"Error in Symbrio main project export on creatign xml file whith {ExportSymbrioParam1}, {ExportSymbrioParam2}, {ExportSymbrioParam3}, {ExportSymbrioParam4}")
                            log(ex.Message)
                        End Try

                        ' create the po export
                        Dim SymbrioProjectOut = New SymbrioProjectIn

                        Dim POrouting As New SymbrioRouting
                        Dim POproject As New SymbrioProject()

                        POrouting.DestinationType = "ZZ"
                        POrouting.DestinationValue = ExportSymbrioParam5
                        POrouting.SourceType = "ZZ"
                        POrouting.SourceValue = "MELRORO"

                        ' The work order is exported as active when its status is _Aktiv or
                        ' _Skapad and as inactive otherwise. Its ProjectNo is the work order id.
                        Dim Active2 As Boolean? = wo.int_status = woStatus._Aktiv
                        Dim Nonactive2 As Boolean? = wo.int_status = woStatus._Skapad
                        Dim delConfirm As Boolean? = Active2 Or Nonactive2

                        POproject.CompanyCode = ExportSymbrioParam4
                        POproject.DivisionCode = IIf(IsDBNull(wo.int_project1), "", wo.int_project1)
                        POproject.MainProjectNo = AOmainProjectString
                        POproject.ProjectNo = wo.id
                        POproject.ProjectName = wo.str_workingsite
                        POproject.PlCode = wo.int_manager
                        POproject.Active = IIf(delConfirm, 1, 0)
                        POproject.ActiveStart = IIf(IsDBNull(wo.time_created), "", wo.time_created?.ToString("yyyy-MM-dd"))
                        If wo.time_end.Length >= 10 Then
                            POproject.ActiveEnd = wo.time_end.Substring(0, 10)
                        Else
                            POproject.ActiveEnd = wo.time_end
                        End If

                        SymbrioProjectOut.Routing = POrouting
                        SymbrioProjectOut.Project = POproject

                        Try
                            ' The name has the form AO_<work order id>_<project string>-<GUID>,
                            ' the same form used for work orders of inactive projects in the
                            ' project export.
                            SymbrioProjectOut.ToXmlFile($"AO_{wo.id}_{AOmainProjectString}-{AOGuid}")
                        Catch ex As Exception
                            log($"Error in Symbrio workorder export on creatign xml file whith {ExportSymbrioParam1}, {ExportSymbrioParam2}, {ExportSymbrioParam3}, {ExportSymbrioParam4}")
                            log(ex.Message)
                        End Try

                        ' export the main project and project to Symbrio ftp
                        Try
                            ' The upload order here is the main project file, a 2000 ms pause,
                            ' then the AO file.
                            Dim _exportFiles As String() = GetFilesToExport(AOGuid)
                            ' find the Huvudprojektfil
                            Dim mainProjFile As String = Array.Find(_exportFiles, Function(s As String) IO.Path.GetFileName(s).StartsWith("HuvudProjekt"))
                            ' find the arbetsorderfil
                            Dim ProjFile As String = Array.Find(_exportFiles, Function(s As String) IO.Path.GetFileName(s).StartsWith("AO"))
                            ExportSymbrioFile(mainProjFile, ExportSymbrioParam1, ExportSymbrioParam2, ExportSymbrioParam3, "Incoming")
                            System.Threading.Thread.Sleep(2000)
                            ExportSymbrioFile(ProjFile, ExportSymbrioParam1, ExportSymbrioParam2, ExportSymbrioParam3, "Incoming")
                        Catch ex As Exception
                            log($"Error in Symbrio project export on export to Symbrio ftp server whith {ExportSymbrioParam1}, {ExportSymbrioParam2}, {ExportSymbrioParam3}, {ExportSymbrioParam4}")
                            log(ex.Message)
                        End Try

                        ' update the symbrio config table with time_sync
                        MelroroSyncHandler.UpdateSyncTime(rs1("id"))
                    Next

                    ' As in the project export, a bound still at Date.MinValue is stored as
                    ' Nothing.
                    nextWOExportBoundary = IIf(nextWOExportBoundary = Date.MinValue, Nothing, nextWOExportBoundary)

                    ' update time_sync for workorder
                    Try
                        ' This stores the newest time_modified seen, including work orders that
                        ' were skipped, so the next run starts after them.
                        ctx.Database.ExecuteSqlCommand("update external_sync_config set time_sync = {0} where id = {1}", nextWOExportBoundary, rs1("id"))
                    Catch ex As Exception
                        log($"Error in Symbrio workorder export on updating external_sync_config time_sync")
                        log(ex.Message)
                    End Try
                End Using
        End Select
    End Sub

#End Region

#End Region

End Module
