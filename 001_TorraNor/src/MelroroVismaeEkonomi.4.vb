Imports System.Net
Imports AlvoRix
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Partial Module MelroroVismaeEkonomi
    Partial Public Class VismaeEconomyAdapter
        Inherits IntegrationAdapter

        ''' <summary>
        ''' Sends the first value in params as the JSON body of a POST to _apiBaseUri plus
        ''' requestItem, and returns one deserialized T. Only params(0) is read, so the key each
        ''' Export method gives its value never reaches the server. The result is typed Object, and
        ''' callers convert it to their own return type.
        ''' </summary>
        Private Function PostItem(Of T)(requestItem As String, params As Specialized.NameValueCollection)
            Dim items As List(Of T)
            ' Content-Length must count bytes, not characters: a body of one "ø" is one character
            ' but two UTF-8 bytes.
            Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(params(0))
            Dim request As WebRequest = WebRequest.Create(New Uri(_apiBaseUri & requestItem))
            request.ContentType = "application/json"
            request.Method = "POST"
            request.ContentLength = byteArray.Length
            ' Bearer token auth reads accessToken as it is when the request is built.
            request.Headers.Add(HttpRequestHeader.Authorization, String.Format("Bearer {0}", Me.accessToken))

            ' The body has to be fully written before GetResponse is called, because that call
            ' sends the request; reversing the two steps would send an empty POST.
            Using datastream As IO.Stream = request.GetRequestStream()
                datastream.Write(byteArray, 0, byteArray.Length)
                datastream.Close()
            End Using

            Dim responseFromServer As String
            ' For HttpWebRequest, a non-success HTTP status makes GetResponse throw a
            ' WebException, so no error body reaches the parsing below.
            Using response As WebResponse = request.GetResponse()
                Using objStream As IO.Stream = response.GetResponseStream()
                    Using objReader As New IO.StreamReader(objStream)
                        responseFromServer = objReader.ReadToEnd()
                        objReader.Close()
                        objStream.Close()
                    End Using
                End Using
            End Using

            Dim settings As New JsonSerializerSettings()
            ' Null JSON members are skipped, so the matching properties of T keep their default
            ' values instead of being set to Nothing.
            settings.NullValueHandling = NullValueHandling.Ignore
            ' The server may answer with an array or a single object. An array such as
            ' "[{..},{..}]" becomes a list of two, and only the first is returned. A body with
            ' leading whitespace before "[" takes the single-object branch.
            If responseFromServer.StartsWith("[") Then
                items = JsonConvert.DeserializeObject(Of List(Of T))(responseFromServer, settings)
            Else
                items = New List(Of T)({JsonConvert.DeserializeObject(Of T)(responseFromServer, settings)})
            End If
            Return items.First
        End Function
        Private Function PutItem(Of T)(item As T)
            Dim result As T = Nothing
            Return result
        End Function
        ''' <summary>
        ''' Requests OAuth tokens and returns the parsed JSON reply, which for a JSON object is a
        ''' dictionary of its members.
        ''' </summary>
        Function Authenticate(params As Dictionary(Of String, String)) As Dictionary(Of String, Object)
            ' appSetting VismaeEkonomiTokenUrl of the program's config file, without it the address written here.
            Dim url As String = If(System.Configuration.ConfigurationManager.AppSettings("VismaeEkonomiTokenUrl"), "https://auth-sandbox.test.vismaonline.com" & "/eaccountingapi/oauth/token")
            Dim clt As New System.Net.WebClient()
            Dim reqparm As New Specialized.NameValueCollection()
            ' Only the refresh_token grant is built here. Without that key, no headers are set and
            ' an empty form is posted.
            If params.ContainsKey("refresh_token") Then
                ' Basic auth carries the Base64 of "client_id:client_secret"; for id "a" and
                ' secret "b" the header value is "Basic YTpi".
                Dim encoded As String = System.Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(params("client_id") & ":" & params("client_secret")))
                clt.Headers.Add(HttpRequestHeader.Authorization, String.Format("Basic {0}", encoded))
                clt.Headers.Add(HttpRequestHeader.ContentType, "application/x-www-form-urlencoded")
                reqparm.Add("refresh_token", params("refresh_token"))
                reqparm.Add("grant_type", params("grant_type"))
                reqparm.Add("redirect_uri", params("redirect_uri"))
            End If
            ' UploadValues posts reqparm as a form and returns the raw reply bytes.
            Dim responsebytes As Object = clt.UploadValues(url, reqparm)
            ' The bytes are decoded with Encoding.Default, the system's ANSI code page, not with
            ' UTF-8.
            Dim responsebody As String = System.Text.Encoding.[Default].GetString(responsebytes)
            Dim jss As New JavaScriptSerializer
            Return jss.Deserialize(Of Object)(responsebody)
        End Function
        ''' <summary>
        ''' Builds the request path through reflection by invoking a shared
        ''' GetRequestString(DateTime) on T, so T must declare one as Article does. An omitted
        ''' fromDate is DateTime.MinValue.
        ''' </summary>
        Public Function Fetch(Of T As VismaeEkonomiObject)(Optional fromDate As DateTime = Nothing) As List(Of T)
            Dim requestString = GetType(T).InvokeMember("GetRequestString", Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, New Object() {fromDate})

            Return GetItem(Of T)(requestString)
        End Function
        Public Function GetArticle(ByVal fromDate As DateTime) As List(Of Article)
            ' The date goes out as year-month-day, and includeInactive=false limits the listing to
            ' active articles; Article.GetRequestString builds the same path.
            Dim uri = "articles?changedFromDate=" & fromDate.ToString("yyyy-MM-dd") & "&includeInactive=false"
            Return GetItem(Of Article)(uri)
        End Function

        Public Function GetCustomer(ByVal fromDate As DateTime) As List(Of CustomerListItem)
            Dim uri = "customerlistitems?changedFromDate=" & fromDate.ToString("yyyy-MM-dd") & "&includeInactive=false"
            Return GetItem(Of CustomerListItem)(uri)
        End Function

        Public Function GetCustomerDetils(ByVal customerId As Guid) As Customer
            Dim uri = "customers/" & customerId.ToString
            ' First throws InvalidOperationException if the result list is empty.
            Return CType(GetItem(Of Customer)(uri), List(Of Customer)).First
        End Function

        Public Function GetTermsOfPayment(Optional id As String = "") As List(Of TermsOfPayment)
            ' With the default empty id, the path ends in a bare "termsofpayment/".
            Dim uri = "termsofpayment/" & id
            Return GetItem(Of TermsOfPayment)(uri)
        End Function

        Public Function GetInvoice(ByVal fromDate As DateTime) As List(Of CustomerInvoiceListItem)
            Dim uri = "customerinvoicelistitems?changedFromDate=" & fromDate.ToString("yyy-MM-dd")
            Return GetItem(Of CustomerInvoiceListItem)(uri)
        End Function

        Public Function GetInvoiceDetails(ByVal invoiceId As Guid) As CustomerInvoice
            Dim uri = "customerinvoices/" & invoiceId.ToString
            Return CType(GetItem(Of CustomerInvoice)(uri), List(Of CustomerInvoice)).First
        End Function

        Public Function GetPrice() As List(Of String)

        End Function

        Public Function GetPricelist() As List(Of String)

        End Function

        Public Function GetSupplierinvoice(ByVal fromDate As DateTime) As List(Of SupplierInvoices)
            Dim uri = "supplierinvoices?changedFromDate=" & fromDate.ToString("yyy-MM-dd")
            Return GetItem(Of SupplierInvoices)(uri)
        End Function

        Public Function GetVoucher(ByVal yearId As String) As List(Of Voucher)
            Return GetItem(Of Voucher)("vouchers/" & yearId)
        End Function

        Public Function GetFiscalYear() As List(Of FiscalYear)
            Return GetItem(Of FiscalYear)("fiscalyears")
        End Function

        ''' <summary>
        ''' jsonCustomer must already be serialized JSON; it is sent unchanged as the body.
        ''' </summary>
        Public Function ExportCustomer(jsonCustomer As String, action As String) As Customer
            Dim params As New System.Collections.Specialized.NameValueCollection
            ' Any action other than "Insert" leaves params empty, while PostItem still reads
            ' params(0).
            If action = "Insert" Then
                params.Add("customer", jsonCustomer)
            End If
            Return PostItem(Of Customer)("customers", params)
        End Function

        Public Function ExportInvoiceDraft(jsonCustomerInvoice As String, action As String) As CustomerInvoiceDraft
            Dim params As New System.Collections.Specialized.NameValueCollection
            If action = "Insert" Then
                params.Add("customerInvoiceDraft", jsonCustomerInvoice)
            End If
            Return PostItem(Of CustomerInvoiceDraft)("customerinvoicedrafts", params)
        End Function

        Public Function ExportSupplierinvoiceDraft(jsonSupplierinvoice As String, action As String) As SupplierInvoiceDraft
            Dim params As New System.Collections.Specialized.NameValueCollection
            If action = "Insert" Then
                params.Add("supplierinvoice", jsonSupplierinvoice)
            End If
            Return PostItem(Of SupplierInvoiceDraft)("supplierinvoicedrafts", params)
        End Function

        Public Function ExportSupplier(jsonSupplier As String, action As String) As Suppliers
            Dim params As New System.Collections.Specialized.NameValueCollection
            If action = "Insert" Then
                params.Add("supplier", jsonSupplier)
            End If
            Return PostItem(Of Suppliers)("suppliers", params)
        End Function

        ''' <summary>
        ''' Fetches changed active articles, keeps those whose NameEnglish equals "melroro", and
        ''' gives each a local unit number. The Select returns each item unchanged.
        ''' </summary>
        Public Function GetMelroroArticle(ByVal fromDate As DateTime) As List(Of MelroroArticle)
            Dim uri = "articles?changedFromDate=" & fromDate.ToString("yyyy-MM-dd") & "&includeInactive=false"
            Dim articles = CType(GetItem(Of MelroroArticle)(uri), List(Of MelroroArticle)).Where(Function(item)
                                                                   Return item.NameEnglish = "melroro"
                                                               End Function).Select(Function(item)
                                                                                        Return item
                                                                                    End Function).ToList
            ' Each kept article costs one more API request for its unit and one database lookup,
            ' which may insert a row, in MelroroArticlesUnit.
            For Each currentArticle In articles
                Dim uriUnit = "units/" & currentArticle.UnitId.ToString
                Dim articleUnit = CType(GetItem(Of Unit)(uriUnit), List(Of Unit)).First
                Dim unitId = MelroroArticlesUnit(articleUnit.Abbreviation)
                currentArticle.MelroroUnitId = unitId
            Next
            Return articles
        End Function

        ''' <summary>
        ''' Maps a unit abbreviation to an int_no among the 'article_unit' object values. An unknown
        ''' abbreviation is first inserted with the next free number and then read back. A Nothing
        ''' code is stored and matched as an empty string.
        ''' </summary>
        Public Shared Function MelroroArticlesUnit(ByVal unitCode As String) As Integer
            Dim returnUnitid = 0
            Dim command = "select int_no from object_value where int_property = (select id from object_property where str_name = 'article_unit') and str_name = @unitCode"
            Dim selectCommand As New SqlClient.SqlCommand(command, conn2)
            selectCommand.Parameters.AddWithValue("@unitCode", If(unitCode, String.Empty))
            ' conn2, rs2 and query are not locals, and MelroroArticleGroup uses rs2 on the same
            ' connection. Each reader is closed before the next command runs, since a connection
            ' normally allows only one open reader.
            rs2 = selectCommand.ExecuteReader
            Try
                If rs2.Read Then
                    returnUnitid = rs2("int_no")
                    rs2.Close()
                Else
                    rs2.Close()
                    ' The new int_no is the current maximum plus one, or 1 when there are none:
                    ' existing numbers 1, 2 and 5 give 6.
                    query = New SqlClient.SqlCommand("insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon) values ((select id from object_property where str_name = 'article_unit'), (select isnull(max(int_no), 0) + 1 from object_value where int_property = (select id from object_property where str_name = 'article_unit')), @unitCode, '', 0, '0,1', '', getdate(), '')", conn2)
                    query.Parameters.AddWithValue("@unitCode", If(unitCode, String.Empty))
                    query.ExecuteNonQuery()
                    ' The inserted row is read back by name rather than computing the number in
                    ' code, so the method returns what the database stored.
                    query = New SqlClient.SqlCommand("select int_no from object_value where int_property = (select id from object_property where str_name = 'article_unit') and str_name = @unitCode", conn2)
                    query.Parameters.AddWithValue("@unitCode", If(unitCode, String.Empty))
                    log(query.CommandText)
                    rs2 = query.ExecuteReader
                    If rs2.Read Then
                        returnUnitid = rs2("int_no")
                    End If
                    rs2.Close()
                End If
            Catch ex As Exception
                ' The reader is closed before the exception is rethrown, so conn2 is free for the
                ' next command.
                If rs2 IsNot Nothing AndAlso Not rs2.IsClosed Then rs2.Close()
                log("ERROR externalSyncImportVismaeEkonomiMelroroArticle: " & ex.Message & ", " & query.CommandText)
                Throw ex
            End Try
            Return returnUnitid
        End Function

        ''' <summary>
        ''' Resolves a remote article category name to a local article_category int_no. If no
        ''' mapping matches, it falls back to the default_article_category setting, and returns 0 if
        ''' that is also missing.
        ''' </summary>
        Public Shared Function MelroroArticleGroup(Optional ByVal artGroup As String = "group") As Integer
            Dim group = 0
            Dim remoteArticleCategoryName As String = artGroup

            ' Only rows whose str_parameter contains the mapping marker are scanned, and the first
            ' row that lists the name wins.
            rs2 = New SqlClient.SqlCommand("select int_no, str_parameter from object_value where int_property = (select id from object_property where str_name = 'article_category') and str_parameter like '%fortnox=%'", conn2).ExecuteReader
            While rs2.Read
                ' Takes the text after the first marker, cuts it at the next "&", and splits it on
                ' commas. For "x=1&" followed by the marker and "A,B&y=2", the list is {"A","B"},
                ' so "B" matches.
                Dim mappings = Split(Split(Split(rs2("str_parameter"), "fortnox=")(1), "&")(0), ",")
                If mappings.Contains(remoteArticleCategoryName) Then
                    group = rs2("int_no")
                    Exit While
                End If
            End While
            rs2.Close()

            If group = 0 Then
                rs2 = New SqlClient.SqlCommand("select str_value from meta_setting where str_property = 'default_article_category'", conn2).ExecuteReader
                If rs2.Read Then
                    ' str_value is converted implicitly to Integer, so a non-numeric setting
                    ' throws here.
                    group = rs2("str_value")
                End If
                rs2.Close()
            End If

            Return group
        End Function

        Public Function GetContacts() As List(Of String)
            Return Nothing
        End Function

        Public Function GetSuppliers(ByVal fromDate As DateTime) As List(Of SupplierListItem)
            Dim uri = "supplierlistitems?changedFromDate=" & fromDate.ToString("yyy-MM-dd") & "&includeInactive=false"
            Return GetItem(Of SupplierListItem)(uri)
        End Function

        Public Function GetSupplierDetails(ByVal supplierId As Guid) As Suppliers
            Dim uri = "suppliers/" & supplierId.ToString
            Return CType(GetItem(Of Suppliers)(uri), List(Of Suppliers)).First
        End Function

        Public Function GetProfitCentres() As List(Of CostCenter)
            Return GetItem(Of CostCenter)("costcenters")
        End Function

        Public Function GetAccounts(ByVal fiscalYearId As Guid) As List(Of Account)
            Return GetItem(Of Account)("accounts/" & fiscalYearId.ToString)
        End Function

        Public Function GetCurrencies() As List(Of String)
            Return Nothing
        End Function

        Public Function GetProjects() As List(Of String)
            Return Nothing
        End Function

        Public Function GetDiscounts() As List(Of String)
            Return Nothing
        End Function

        Public Function GetMelroroProject() As List(Of String)
            Return Nothing
        End Function

    End Class
    ''' <summary>
    ''' Base for API record types, giving them helpers that turn column-to-value maps into SQL text.
    ''' </summary>
    Public MustInherit Class VismaeEkonomiObject
        Protected api As VismaeEconomyAdapter = Nothing
        <JsonIgnore>
        Public ReadOnly Property ImportUpdateString(table As String, setMap As Dictionary(Of String, String), whereMap As Dictionary(Of String, String)) As String
            Get
                ' Every value is wrapped in single quotes as given: set {a:"1", b:"x"} and where
                ' {id:"5"} on table t give "update t set a='1', b='x' where id='5'".
                Return "update " & table & " set " & Join((From item In setMap Select item.Key & "='" & item.Value & "'").ToArray, ", ") & " where " & Join((From item In whereMap Select item.Key & "='" & item.Value & "'").ToArray, " and ")
            End Get
        End Property
        Public ReadOnly Property ImportInsertString(table As String, paramMap As Dictionary(Of String, String)) As String
            Get
                ' Column names and values come from the same dictionary, so their order lines up:
                ' {a:"1", b:"x"} gives "insert into t (a, b) values ('1', 'x')".
                Return "insert into " & table & " (" & Join(paramMap.Keys.ToArray, ", ") & ") values ('" & Join(paramMap.Values.ToArray, "', '") & "')"
            End Get
        End Property
        Public Shared Function GetRequestString(Of T As VismaeEkonomiObject)(fromDate As DateTime) As String
            Dim fn As System.Reflection.MethodInfo = GetType(T).GetMethod("GetRequestString")
            Return ""
        End Function
    End Class
    ''' <summary>
    ''' One article record from the API, which can be written to the imported_article table.
    ''' </summary>
    Public Class Article
        Inherits VismaeEkonomiObject
        Public Shared Test As String = "mu"

        Private _Id As Guid
        Public Property Id() As Guid
            Get
                Return _Id
            End Get
            Set(ByVal value As Guid)
                _Id = value
            End Set
        End Property

        Private _IsActive As Boolean
        Public Property IsActive() As Boolean
            Get
                Return _IsActive
            End Get
            Set(ByVal value As Boolean)
                _IsActive = value
            End Set
        End Property

        Private _Number As String
        Public Property Number() As String
            Get
                Return _Number
            End Get
            Set(ByVal value As String)
                _Number = value
            End Set
        End Property

        Private _Name As String
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _NameEnglish As String
        ''' <summary>
        ''' GetMelroroArticle filters on this value.
        ''' </summary>
        Public Property NameEnglish() As String
            Get
                Return _NameEnglish
            End Get
            Set(ByVal value As String)
                _NameEnglish = value
            End Set
        End Property

        Private _NetPrice As Decimal
        Public Property NetPrice() As Decimal
            Get
                Return _NetPrice
            End Get
            Set(ByVal value As Decimal)
                _NetPrice = value
            End Set
        End Property

        Private _GrossPrice As Decimal
        ''' <summary>
        ''' Stored locally as dec_pricebuy in both the insert and the update text.
        ''' </summary>
        Public Property GrossPrice() As Decimal
            Get
                Return _GrossPrice
            End Get
            Set(ByVal value As Decimal)
                _GrossPrice = value
            End Set
        End Property

        Private _CodingId As Guid
        Public Property CodingId() As Guid
            Get
                Return _CodingId
            End Get
            Set(ByVal value As Guid)
                _CodingId = value
            End Set
        End Property

        Private _UnitId As Guid
        ''' <summary>
        ''' GetMelroroArticle uses this to request the article's unit.
        ''' </summary>
        Public Property UnitId() As Guid
            Get
                Return _UnitId
            End Get
            Set(ByVal value As Guid)
                _UnitId = value
            End Set
        End Property

        Private _UnitName As String
        Public Property UnitName() As String
            Get
                Return _UnitName
            End Get
            Set(ByVal value As String)
                _UnitName = value
            End Set
        End Property

        Private _StockBalance As Decimal
        Public Property StockBalance() As Decimal
            Get
                Return _StockBalance
            End Get
            Set(ByVal value As Decimal)
                _StockBalance = value
            End Set
        End Property

        Private _StockBalanceReserved As Decimal
        Public Property StockBalanceReserved() As Decimal
            Get
                Return _StockBalanceReserved
            End Get
            Set(ByVal value As Decimal)
                _StockBalanceReserved = value
            End Set
        End Property

        Private _StockBalanceAvailable As Decimal
        Public Property StockBalanceAvailable() As Decimal
            Get
                Return _StockBalanceAvailable
            End Get
            Set(ByVal value As Decimal)
                _StockBalanceAvailable = value
            End Set
        End Property

        Private _ChangedUtc As Date
        Public Property ChangedUtc() As Date
            Get
                Return _ChangedUtc
            End Get
            Set(ByVal value As Date)
                _ChangedUtc = value
            End Set
        End Property

        ''' <summary>
        ''' Updates the imported_article row matched by company and article number. The number is
        ''' cut to 16 characters and the name to 255, the same as on insert, so both statements
        ''' match the same row.
        ''' </summary>
        Public Overloads ReadOnly Property ImportUpdateString As String
            Get
                Dim setMap As New Dictionary(Of String, String) From {
                    {"dec_pricebuy", toSQLdec(GrossPrice)},
                    {"str_name", toSQLstr(Left(Name, 255))}
                }
                Dim whereMap As New Dictionary(Of String, String) From {
                    {"int_company", rs1("int_company")},
                    {"str_no", toSQLstr(Left(Number, 16))}
                }
                Return ImportUpdateString("imported_article", setMap, whereMap)
            End Get
        End Property
        Public Overloads ReadOnly Property ImportInsertString As String
            Get
                ' Holds the same four columns the update uses, with company and number as the keys
                ' of the row.
                Dim paramMap As New Dictionary(Of String, String) From {
                    {"int_company", rs1("int_company")},
                    {"str_no", toSQLstr(Left(Number, 16))},
                    {"dec_pricebuy", toSQLdec(GrossPrice)},
                    {"str_name", toSQLstr(Left(Name, 255))}
                }
                Return ImportInsertString("imported_article", paramMap)
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base helper and is what Fetch(Of Article) invokes; it returns the same path
        ''' GetArticle builds.
        ''' </summary>
        Public Shared Shadows Function GetRequestString(ByVal fromDate As DateTime) As String
            Return "articles?changedFromDate=" & fromDate.ToString("yyyy-MM-dd") & "&includeInactive=false"
        End Function

    End Class
    Partial Public Class MelroroArticle
        Inherits Article
    End Class
End Module
