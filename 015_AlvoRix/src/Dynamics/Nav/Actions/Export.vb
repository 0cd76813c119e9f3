' Maps data from sync objects or XML documents into the model objects for an ERP web service, and
' sends requests to that service. The mapping functions build time-report and article-order
' journal lines, sales invoices, projects, work orders and purchase invoices, each with its own
' line numbering, sign and discount rules. The synchronous MakeRequest escapes an XML document,
' wraps it as the text of a SOAP envelope under the named action, and posts it. The HttpClient
' methods post raw XML or perform GETs through a handler built from the credential properties.
' Every request method reads UserName and Password when it is called, so these must be set first.
' Request failures are rethrown as new exceptions that carry the message, the inner message and
' the stack trace, with the original kept as InnerException.
Imports System.IO
Imports System.Net
Imports System.Text
Imports AlvoRix.Dynamics.Nav.Models
Imports System.Net.Http
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Xml.Linq
Imports AlvoRix.Infrastructure.Syncdata
Imports System.Text.RegularExpressions
Imports System.Net.Http.Headers
Imports AlvoRix.Dynamics.Nav.Models.xml
Imports PropertyXml = AlvoRix.Dynamics.Nav.Models.xml.properties
Namespace Dynamics.Nav.Actions
''' <summary>
''' Connection settings are mutable public properties with no validation. The mapping functions read
''' none of them, and only the request methods use the credentials.
''' </summary>
Public Class Export
    ''' <summary>
    ''' Logging callback supplied by the caller. The constructor invokes it at once, so passing
    ''' Nothing makes construction fail with a NullReferenceException. MakeRequest also uses it to
    ''' log the URL, and MakeRequestAsync uses it to log errors before rethrowing.
    ''' </summary>
    ReadOnly _log As Action(Of String)

    ''' <summary>
    ''' Assigned a default in the constructor, but no method here reads it. The request methods take
    ''' their URL as an argument, so callers have to pass it in themselves, for example through
    ''' CreateRequestUrl.
    ''' </summary>
    Public Property BaseUrl As String
    ''' <summary>
    ''' UserName and Password feed both request paths: the NetworkCredential in the SOAP MakeRequest
    ''' and the handler built by GetHttpClientHandler.
    ''' </summary>
    Public Property UserName As String
    Public Property Password As String
    ''' <summary>
    ''' Only GetHttpClientHandler puts this into a credential. The SOAP MakeRequest builds its
    ''' NetworkCredential from user name and password alone, so its requests carry no domain.
    ''' </summary>
    Public Property Domain As String


    ''' <summary>
    ''' The constructor logs before it assigns the default base URL. Credentials are left unset and
    ''' must be assigned before any request.
    ''' </summary>
    Public Sub New(logAction As Action(Of String))
        _log = logAction
        _log.Invoke("new export")
        BaseUrl = "http://nav-test.example:7047/TEST_2017/WS" 'serviceuri
    End Sub

    ''' <param name="service">account</param>
    Public Function CreateRequestUrl(url As String, service As String, xml As String) As String
        ' Joins the two parts with a single slash and ignores the xml argument. For url ".../WS"
        ' and service "Customer" the result is ".../WS/Customer". Nothing trims a trailing slash
        ' from url.
        Return String.Format("{0}/{1}", url, service)

    End Function
    ''' <summary>
    ''' Each call builds a new handler whose credential is a snapshot of Domain, UserName and
    ''' Password at that moment. The handler is handed to an HttpClient inside a Using block, so it
    ''' is disposed together with that client and is never reused.
    ''' </summary>
    Public Function GetHttpClientHandler() As HttpClientHandler
        Dim wc As New NetworkCredential
        wc.Domain = Domain
        wc.UserName = UserName
        wc.Password = Password
        'initialize the http messsage handler with the credentials
        Dim handler As New HttpClientHandler
        ' The handler answers authentication challenges from the server with this credential.
        ' Requests sent through HttpClient therefore authenticate as the configured account,
        ' domain included.
        handler.Credentials = wc
        Return handler
    End Function

    ''' <summary>
    ''' Builds the SOAP envelope by concatenating strings. xmlData goes in verbatim as the text
    ''' content of txtXml, so it must already be escaped, which MakeRequest does through EscapeXml.
    ''' soapaction becomes the element name in the ws namespace. For action "X" the body reads
    ''' &lt;ws:X&gt;&lt;ws:txtXml&gt;…&lt;/ws:txtXml&gt;&lt;/ws:X&gt;. The same name must appear in
    ''' the SOAPAction header that MakeRequest sets.
    ''' </summary>
    Private Function MakeSoupXml(xmlData As String, soapaction As String) As String
        Dim soupString As String = ""
        'Add soap envolope afterwards
        soupString &= "<?xml version=""1.0"" encoding=""utf-8""?>"
        soupString &= "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"""
        soupString &= " xmlns:ws=""urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav"">"
        soupString &= "<soapenv:Body>"
        ' soapaction is inserted without escaping, so it must be a valid XML element name.
        ' Otherwise the envelope is malformed.
        soupString &= $"<ws:{soapaction}>"
        soupString &= $"<ws:txtXml>{xmlData}</ws:txtXml>"
        soupString &= $"</ws:{soapaction}>"
        soupString &= "</soapenv:Body>"
        soupString &= "</soapenv:Envelope>"
        Return soupString
    End Function
    ''' <summary>
    ''' The synchronous SOAP call runs in this order: escape the payload, wrap it in the envelope,
    ''' set credentials, headers and length, write the UTF-8 bytes, then read the whole response
    ''' body. The result is the raw response text with the SOAP envelope still around it, and
    ''' callers parse it themselves. An error status surfaces as an exception, not as a returned
    ''' string.
    ''' </summary>
    Public Function MakeRequest(url As String, xmlData As String, soapaction As String) As String


        Dim resultString As String

        Try
            _log.Invoke($"Url: {url}")
            Dim data As Stream
            Dim utf8 As UTF8Encoding = New UTF8Encoding()

            ' 120000 milliseconds is two minutes. It is applied to request.Timeout further down,
            ' which governs the wait in GetResponse.
            Dim timeOutValue As Integer = 120000

            ' This credential has no domain, unlike the one built in GetHttpClientHandler.
            Dim myCredentials = New NetworkCredential(UserName, Password)
            Dim escapedString As String = MakeSoupXml(EscapeXml(xmlData), soapaction)
            Dim request As WebRequest = WebRequest.CreateHttp(url)
            request.Credentials = myCredentials
            ' The header value is the codeunit namespace, a colon and the action name. It must
            ' name the same operation as the body element built in MakeSoupXml.
            request.Headers.Add("SOAPAction", $"urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:{soapaction}")
            request.ContentType = "text/xml; charset=utf-8"

            request.ContentLength = escapedString.Length
            ' ContentLength has to count bytes, not characters, and this assignment replaces the
            ' character count set just above. For "<x>å</x>" the string has 8 characters, but "å"
            ' takes two UTF-8 bytes, so 9 bytes are declared and sent.
            request.ContentLength = utf8.GetBytes(escapedString).Length
            request.Method = "POST"
            Dim requestWriter As Stream = request.GetRequestStream()

            ' ContentLength and Method are set before GetRequestStream because they cannot change
            ' once the stream is open. The stream is closed before GetResponse so that the body is
            ' complete when the request goes out.
            requestWriter.Write(utf8.GetBytes(escapedString), 0, CInt(request.ContentLength))
            requestWriter.Close()
            request.Timeout = timeOutValue
            ' HttpWebRequest throws WebException for error status codes. A SOAP fault returned
            ' with an error status therefore lands in the WebException catch below and is rethrown
            ' wrapped.
            data = request.GetResponse().GetResponseStream()
            ' StreamReader decodes as UTF-8 unless it detects a byte-order mark, which fits the
            ' UTF-8 the service is sent.
            resultString = New StreamReader(data).ReadToEnd()

        Catch ex As Net.ProtocolViolationException
            ' Each catch wraps the original as InnerException and copies its message, inner
            ' message and stack trace into the new message. The four specific handlers share the
            ' prefix "Error on webrequest", and only the final general catch uses "Error in
            ' MakeRequest".
            Throw New Exception($"Error on webrequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
        Catch ex As Net.WebException
            Throw New Exception($"Error on webrequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
        Catch ex As InvalidOperationException
            Throw New Exception($"Error on webrequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
        Catch ex As NotSupportedException
            Throw New Exception($"Error on webrequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
        Catch ex As Exception
            Throw New Exception($"Error in MakeRequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)

        End Try
        ' resultString is assigned only at the end of the Try. Every catch rethrows, so any path
        ' that reaches this line has it set.
        Return resultString

    End Function

    ''' <summary>
    ''' Prepares a serialized XML document to travel as text. First it normalizes the document:
    ''' every "utf-16" substring becomes "utf-8", which also affects text values, and CRLF pairs and
    ''' tabs are removed everywhere, inside element text too. Then it entity-escapes the five XML
    ''' special characters. A lone LF without a CR survives the first step.
    ''' </summary>
    Private Function EscapeXml(xmlData As String) As String
        xmlData = xmlData.Replace("utf-16", "utf-8").Replace(vbCrLf, "").Replace(vbTab, "")
        ' Removes runs of spaces between a closing ">" and the next "<". After the step above,
        ' "<a>  <b/>" becomes "<a><b/>". Spaces inside text content that sit next to other
        ' characters are kept.
        xmlData = Regex.Replace(xmlData, "> *<", "><")
        ' The ampersand has to be replaced first. Otherwise the "&" inside each "&lt;", "&gt;" and
        ' so on produced here would be escaped again. In this order "<a>" becomes "&lt;a&gt;". The
        ' whole document then travels as the text value of txtXml rather than as child markup.
        xmlData = xmlData.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
        Return xmlData
    End Function

    ''' <summary>
    ''' Makes a serializer that writes the given type under rootElementName in namespace ns, without
    ''' changing the attributes on the class. Each call builds a new serializer, and the framework
    ''' does not cache serializers built with XmlAttributeOverrides, so a caller that serializes
    ''' repeatedly gains by reusing the returned instance.
    ''' </summary>
    Private Function CreateSerializer(ns As String, type As Type, rootElementName As String) As XmlSerializer

        Dim xmlRootAttribute As New XmlRootAttribute
        xmlRootAttribute.ElementName = rootElementName
        xmlRootAttribute.Namespace = ns
        Dim attr As New XmlAttributes
        attr.XmlRoot = xmlRootAttribute
        Dim attrOverides As New XmlAttributeOverrides
        attrOverides.Add(type, attr)

        Return New XmlSerializer(type, attrOverides)
    End Function

    ''' <summary>
    ''' Returns a serializer that writes Models.Feed as an Atom "feed" root element in the Atom
    ''' namespace.
    ''' </summary>
    Public Function SupplierinvoiceSerializer() As XmlSerializer

        Dim [nameSpace] As New XmlSerializerNamespaces()
        [nameSpace].Add("m", "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata")
        [nameSpace].Add("d", "http://schemas.microsoft.com/ado/2007/08/dataservices")

        Dim ns As String = "http://www.w3.org/2005/Atom"
        Dim invoiceSerializer As XmlSerializer = CreateSerializer(ns, GetType(Models.Feed), "feed")
        Return invoiceSerializer

    End Function

    ''' <summary>
    ''' Builds an Atom feed wrapper around the given entries and derives base and id from oUrl's
    ''' path segments. For a path /A/WS/Co the segments are "/", "A/", "WS/", "Co". The base then
    ''' ends in "A/WS/" and the id ends in "A/WS/Co/" followed by endPoint. oUrl needs at least
    ''' three path parts, or Segments(3) throws IndexOutOfRangeException.
    ''' </summary>
    Public Function CreateFeed(feedEntryArray As xml.feedEntry(), oUrl As Uri, endPoint As String) As xml.feed

        Dim oUrlbase As String = String.Format("{0}://{1}:{2}/{3}{4}",
                                               oUrl.Scheme, oUrl.Host, oUrl.Port, oUrl.Segments(1), oUrl.Segments(2))

        Dim idAttribute As String = String.Format("{0}://{1}:{2}/{3}{4}{5}/{6}",
                                               oUrl.Scheme, oUrl.Host, oUrl.Port, oUrl.Segments(1), oUrl.Segments(2), oUrl.Segments(3), endPoint)

        ' updated is fixed at DateTime.MinValue. The feed's title text, link title and link href
        ' all carry endPoint.
        Return New xml.feed With {
        .base = oUrlbase,
        .id = idAttribute,
        .title = New xml.feedTitle With {.type = "text", .Value = endPoint},
        .updated = DateTime.MinValue,
        .link = New xml.feedLink With {.rel = "edit", .title = endPoint, .href = endPoint},
        .entry = feedEntryArray
        }

    End Function

    ''' <summary>
    ''' Turns each row of a time-report sync object into one job journal line. The sign is +1 only
    ''' when postType is exactly "plus", and any other value, including "Plus" or Nothing, gives -1.
    ''' Line numbers run 10000, 20000 and so on. Every row is mapped: no rows are skipped and no
    ''' discount is applied. The parses use the current culture, so decimal separators in the data
    ''' must match it.
    ''' </summary>
    Public Function TimereportMapping(syncObj As TimereportSyncData, postType As String) As xml.TimeTransaction

        ' IIf evaluates both branches and returns Object, which is then converted to Decimal. The
        ' branches are constants, so this is harmless here.
        Dim sign As Decimal = IIf(postType = "plus", 1, -1)



        Dim jtr As New TimeTransaction

        Dim items = syncObj.row.ToList
        ' str_project must be an integer string or Integer.Parse throws. Leading zeros are lost on
        ' the round trip back to ProjectNo, so "0123" becomes "123".
        Dim sProjectno As Integer = Integer.Parse(CStr(syncObj.str_project))
        Dim sPostDate As String = Left(CStr(Now.Date()), 10)
        Dim sId = syncObj.id
        Dim sSalesmanno = syncObj.int_salesman

        Dim sDepartment = syncObj.int_office


        Dim Function_Dim2 = syncObj.str_project_custom3_xmldata

        Dim Type As String
        Dim no As Object


        Dim newItems As New List(Of TimeTransactionJobJournalLine)
        Dim n As Integer = 1
        For Each row In items
            ' Only quantity and LineAmount carry the sign. The cost and price totals multiply by
            ' the unsigned parsed quantity. With quantity "2.5", pricebuy "60", price "100" and
            ' postType "minus", you get Quantity -2.5, TotalCost 150, TotalPrice 250 and
            ' LineAmount -250.
            Dim quantity As Decimal = sign * Decimal.Parse(row.dec_quantity)
            Dim priceBuy = row.dec_pricebuy
            Dim priceBuyTotal As Double = Double.Parse(row.dec_pricebuy) * Double.Parse(row.dec_quantity)
            Dim price = row.dec_price
            Dim priceTotal As Double = Double.Parse(row.dec_price) * Double.Parse(row.dec_quantity)
            ' The article number must be numeric and fit a Short, from -32768 to 32767. A value
            ' such as "40000" throws OverflowException. The converted value also becomes
            ' ResourceGroupNo.
            Dim ArticleNoAsShort As Short = CShort(row.str_article_no)
            Dim lessActualAmount As Double = Double.Parse(row.dec_price) * CDbl(quantity)

            Type = "Item"
            no = ArticleNoAsShort
            ' The exact, case-sensitive category "Arbetstid" turns the line into a Resource
            ' numbered by the salesman from the header. Every other category posts as an Item
            ' numbered by the article.
            If row.str_category = "Arbetstid" Then
                Type = "Resource"
                no = sSalesmanno
            End If

            ' Template "PROJECT", batch "MELRORO" and project task 110 are fixed for every line.
            ' CStr of a Date at midnight prints only the date in the current culture's short
            ' format, and Left keeps at most ten characters of it. Both description fields are cut
            ' to 50 characters.
            Dim newLine As New TimeTransactionJobJournalLine With {.JournalTemplateName = "PROJECT",
                                                                   .JournalBatchName = "MELRORO",
                                                                   .JournalLineNo = CStr(n * 10000),
                                                                   .ProjectNo = CStr(sProjectno),
                                                                   .PostingDate = Left(CStr(Now.Date()), 10),
                                                                   .DocumentNo = CStr(sId),
                                                                   .Type = Type,
                                                                   .No = no,
                                                                   .Description = Left(syncObj.str_description, 50),
                                                                   .Quantity = String.Format("{0}", quantity),
                                                                   .UnitCost = priceBuy,
                                                                   .TotalCost = CStr(priceBuyTotal),
                                                                   .UnitPrice = price,
                                                                   .TotalPrice = CStr(priceTotal),
                                                                   .ResourceGroupNo = CStr(ArticleNoAsShort),
                                                                   .UnitOfMeasureCode = row.str_unit,
                                                                   .Chargeable = "",
                                                                   .Department_Dim1 = CStr(sDepartment),
                                                                   .Function_Dim2 = Function_Dim2,
                                                                   .DocumentDate = CStr(syncObj.time_date),
                                                                   .ProjectTaskNo = CStr(110),
                                                                   .LineAmount = CStr(lessActualAmount),
                                                                   .Description2 = Left(syncObj.str_description, 50)
                                         }

            ' n advances only here, so line numbers stay consecutive in steps of 10000.
            newItems.Add(newLine)
            n += 1
        Next
        jtr.JobJournalLine = newItems.ToArray

        Return jtr
    End Function

    ''' <summary>
    ''' The same journal mapping, read from XML. Each header value comes from the first matching
    ''' element anywhere in the document, or Nothing when there is none. Unlike the sync-object
    ''' overload, this one skips rows with zero quantity or an empty article number, applies the row
    ''' discount, and zeroes the sales amounts of excluded rows. Skipped rows do not consume a line
    ''' number.
    ''' </summary>
    Public Function TimereportMapping(xDoc As XDocument, postType As String) As xml.TimeTransaction
        Dim sign As Decimal = IIf(postType = "plus", 1, -1)
        Dim jtr As New TimeTransaction

        Dim items = xDoc.Descendants(XName.Get("row", ""))

        Dim newItems As New List(Of TimeTransactionJobJournalLine)

        Dim sProjectno As String = xDoc.Descendants(XName.Get("str_project", "")).Value
        Dim sPostDate As String = Left(CStr(Now.Date()), 10)
        Dim sId = xDoc.Descendants(XName.Get("id", "")).Value
        Dim sSalesmanno = xDoc.Descendants(XName.Get("int_salesman", "")).Value
        Dim sDepartment = xDoc.Descendants(XName.Get("int_office", "")).Value

        Dim Type As String
        Dim no As String
        Dim n As Integer = 1
        For Each row In items
            Dim quantity As Decimal = Decimal.Parse(row.Descendants(XName.Get("dec_quantity", "")).Value)
            ' The zero test runs on the raw parsed value, before the sign is applied, so a zero
            ' row is skipped for both post types.
            If quantity = 0 Then Continue For
            quantity = quantity * sign

            Dim priceBuy = row.Descendants(XName.Get("dec_pricebuy", "")).Value
            Dim priceBuyTotal As Double = Double.Parse(row.Descendants(XName.Get("dec_pricebuy", "")).Value) * Double.Parse(row.Descendants(XName.Get("dec_quantity", "")).Value)

            Dim discount As Double = 0
            ' An empty dec_discount means no discount. A missing element gives Nothing, and VB
            ' compares Nothing equal to "", so that case also keeps the discount at 0.
            If row.Descendants(XName.Get("dec_discount", "")).Value <> "" Then
                discount = Double.Parse(row.Descendants(XName.Get("dec_discount", "")).Value)
            End If
            Dim discountFactor As Double = discount / 100

            Dim price = Double.Parse(row.Descendants(XName.Get("dec_price", "")).Value)
            ' With dec_quantity "4", dec_price "200" and dec_discount "25", the factor is 0.25.
            ' UnitPrice becomes 150, TotalPrice 800 × 0.75 = 600 and LineAmount 600. For a
            ' non-"plus" post type only Quantity (-4) and LineAmount (-600) turn negative.
            price = price * (1 - discountFactor)

            Dim priceTotal As Double = Double.Parse(row.Descendants(XName.Get("dec_price", "")).Value) * Double.Parse(row.Descendants(XName.Get("dec_quantity", "")).Value)
            priceTotal = priceTotal * (1 - discountFactor)
            Dim articleNumber = row.Descendants(XName.Get("str_article_no", "")).Value
            ' This check comes after all the price parses. A row with an empty article number is
            ' skipped only if its numeric fields parse.
            If articleNumber = "" Then Continue For
            Dim lessActualAmount As Double = Double.Parse(row.Descendants(XName.Get("dec_price", "")).Value) * CDbl(quantity)
            lessActualAmount = lessActualAmount * (1 - discountFactor)

            ' Every row must contain int_exclude, since Element returns Nothing for a missing
            ' child and .Value would then throw. Exclusion zeroes the sales-side amounts only;
            ' UnitCost and TotalCost are kept.
            If row.Element("int_exclude").Value.Trim = "1" Then
                price = 0
                priceTotal = 0
                lessActualAmount = 0

            End If
            Type = "Item"
            no = articleNumber
            ' Resource lines take the salesman from the document header, so every "Arbetstid" row
            ' in the report posts to the same resource.
            If row.Descendants(XName.Get("str_category", "")).Value = "Arbetstid" Then
                Type = "Resource"
                no = sSalesmanno
            End If

            Dim newLine As New TimeTransactionJobJournalLine With {.JournalTemplateName = "PROJECT",
                    .JournalBatchName = "MELRORO",
                    .JournalLineNo = CStr(n * 10000),
                    .ProjectNo = sProjectno,
                    .PostingDate = Left(CStr(Now.Date()), 10),
                    .DocumentNo = sId,
                    .Type = Type,
                    .No = no,
                    .Description = Left(xDoc.Descendants(XName.Get("str_description", "")).Value, 50),
                    .Quantity = String.Format("{0}", quantity),
                    .UnitCost = priceBuy,
                    .TotalCost = CStr(priceBuyTotal),
                    .UnitPrice = price,
                    .TotalPrice = CStr(priceTotal),
                    .ResourceGroupNo = articleNumber,
                    .UnitOfMeasureCode = row.Descendants(XName.Get("str_unit", "")).Value,
                    .Chargeable = Nothing,
                    .Department_Dim1 = CStr(sDepartment),
                    .DocumentDate = xDoc.Descendants(XName.Get("time_date", "")).Value,
                    .ProjectTaskNo = CStr(110),
                    .LineAmount = CStr(lessActualAmount),
                    .Description2 = Left(xDoc.Descendants(XName.Get("str_description", "")).Value, 50)}
            ' The rule is header-level, so it gives the same answer for every line. The flag is
            ' set when the project debit method is "1" or "2" and the debit method is "1": project
            ' "2" with debit "1" sets it, and project "2" with debit "0" does not. VB's Or and And
            ' do not short-circuit, so all three lookups always run.
            If (xDoc.Descendants(XName.Get("int_project_debitmethod", "")).Value = "1" Or xDoc.Descendants(XName.Get("int_project_debitmethod", "")).Value = "2") And xDoc.Descendants(XName.Get("int_debitmethod", "")).Value = "1" Then
                newLine.Additional = True
            End If
            newItems.Add(newLine)
            n += 1
        Next
        jtr.JobJournalLine = newItems.ToArray

        Return jtr
    End Function

    ''' <summary>
    ''' Maps an article order the same way as the XML time-report overload, with these differences:
    ''' the sign is always +1, the article number comes from str_imported_articleno, the project
    ''' task is 160, no description is written, and resource lines take their number from each row's
    ''' own int_salesman_out.
    ''' </summary>
    Public Function ArticleorderMapping(xDoc As XDocument) As xml.TimeTransaction
        Dim sign As Decimal = 1
        Dim jtr As New TimeTransaction

        Dim items = xDoc.Descendants(XName.Get("row", ""))

        Dim newItems As New List(Of TimeTransactionJobJournalLine)

        Dim sProjectno As String = xDoc.Descendants(XName.Get("str_project", "")).Value
        Dim sPostDate As String = Left(CStr(Now.Date()), 10)
        Dim sId = xDoc.Descendants(XName.Get("id", "")).Value
        Dim sDepartment = xDoc.Descendants(XName.Get("int_office", "")).Value

        Dim Type As String
        Dim no As String
        Dim n As Integer = 1
        For Each row In items
            Dim quantity As Decimal = Decimal.Parse(row.Descendants(XName.Get("dec_quantity", "")).Value)
            If quantity = 0 Then Continue For
            quantity = quantity * sign

            Dim priceBuy = row.Descendants(XName.Get("dec_pricebuy", "")).Value
            Dim priceBuyTotal As Double = Double.Parse(row.Descendants(XName.Get("dec_pricebuy", "")).Value) * Double.Parse(row.Descendants(XName.Get("dec_quantity", "")).Value)

            Dim discount As Double = 0
            If row.Descendants(XName.Get("dec_discount", "")).Value <> "" Then
                discount = Double.Parse(row.Descendants(XName.Get("dec_discount", "")).Value)
            End If
            Dim discountFactor As Double = discount / 100

            Dim price = Double.Parse(row.Descendants(XName.Get("dec_price", "")).Value)
            price = price * (1 - discountFactor)

            Dim priceTotal As Double = Double.Parse(row.Descendants(XName.Get("dec_price", "")).Value) * Double.Parse(row.Descendants(XName.Get("dec_quantity", "")).Value)
            priceTotal = priceTotal * (1 - discountFactor)
            Dim articleNumber = row.Descendants(XName.Get("str_imported_articleno", "")).Value
            If articleNumber = "" Then Continue For
            Dim lessActualAmount As Double = Double.Parse(row.Descendants(XName.Get("dec_price", "")).Value) * CDbl(quantity)
            lessActualAmount = lessActualAmount * (1 - discountFactor)
            ' Read per row, so different labour rows of one order can post to different resources.
            Dim int_salesman_out = row.Descendants(XName.Get("int_salesman_out", "")).Value

            If row.Element("int_exclude").Value.Trim = "1" Then
                price = 0
                priceTotal = 0
                lessActualAmount = 0

            End If
            Type = "Item"
            no = articleNumber
            If row.Descendants(XName.Get("str_category", "")).Value = "Arbetstid" Then
                Type = "Resource"
                no = int_salesman_out
            End If

            Dim newLine As New TimeTransactionJobJournalLine With {.JournalTemplateName = "PROJECT",
                    .JournalBatchName = "MELRORO",
                    .JournalLineNo = CStr(n * 10000),
                    .ProjectNo = sProjectno,
                    .PostingDate = Left(CStr(Now.Date()), 10),
                    .DocumentNo = sId,
                    .Type = Type,
                    .No = no,
                    .Quantity = String.Format("{0}", quantity),
                    .UnitCost = priceBuy,
                    .TotalCost = CStr(priceBuyTotal),
                    .UnitPrice = price,
                    .TotalPrice = CStr(priceTotal),
                    .ResourceGroupNo = articleNumber,
                    .UnitOfMeasureCode = row.Descendants(XName.Get("str_unit", "")).Value,
                    .Chargeable = Nothing,
                    .Department_Dim1 = CStr(sDepartment),
                    .DocumentDate = xDoc.Descendants(XName.Get("time_date", "")).Value,
                    .ProjectTaskNo = CStr(160),
                    .LineAmount = CStr(lessActualAmount)}
            If (xDoc.Descendants(XName.Get("int_project_debitmethod", "")).Value = "1" Or xDoc.Descendants(XName.Get("int_project_debitmethod", "")).Value = "2") And xDoc.Descendants(XName.Get("int_debitmethod", "")).Value = "1" Then
                newLine.Additional = True
            End If
            newItems.Add(newLine)
            n += 1
        Next
        jtr.JobJournalLine = newItems.ToArray

        Return jtr
    End Function

    ''' <summary>
    ''' Builds a sales invoice from the root's direct children. The ?. lookups turn a missing
    ''' element into Nothing instead of an exception. Lines come only from row elements directly
    ''' under the root, because Elements does not search deeper, and they are numbered 10000, 20000
    ''' and so on. Any exception propagates to the caller.
    ''' </summary>
    Public Function InvoiceMapping(xDoc As XDocument, int_invoiceId As Integer) As xml.SalesInvoiceList
        Dim res As New xml.SalesInvoiceList()
        Try
            ' This placeholder header is replaced by sih at the end. If mapping throws, res is
            ' never returned.
            res.SalesInvoiceHeader = New xml.SalesInvoiceListSalesInvoiceHeader

            Dim sih As New xml.SalesInvoiceListSalesInvoiceHeader
            sih.SellToCustomerNo = xDoc.Root.Element("str_no")?.Value
            sih.BillToCustomerNo = xDoc.Root.Element("str_no")?.Value
            sih.BillToCustomerName = xDoc.Root.Element("str_assigner")?.Value
            sih.BillToCustomerAddress = xDoc.Root.Element("str_invoice_address1")?.Value
            sih.BillToCustomerAddress2 = xDoc.Root.Element("str_invoice_address2")?.Value
            sih.BillToCity = xDoc.Root.Element("str_invoice_city")?.Value
            sih.YourReference = xDoc.Root.Element("str_invoice_name")?.Value
            sih.PostingDate = Left(CStr(Now.Date()), 10)
            sih.ShortcutDimension1Code = xDoc.Root.Element("int_office")?.Value
            sih.ShortcutDimension2Code = xDoc.Root.Element("str_project_custom3_xmldata")?.Value
            Dim gbg = xDoc.Root.Element("str_bookkeeping_template")?.Value

            ' A template that starts with "KONC-", or equals "BYGG" or "INRIKES", is recomputed
            ' from int_buildservice. A value of 1 gives "KONC-BYGG" or "BYGG", and anything else
            ' gives "KONC-INR" or "INRIKES", keeping the KONC- prefix family. For example,
            ' "KONC-X" with build service 0 becomes "KONC-INR". Any other template, such as
            ' "OTHER", passes through unchanged.
            If Left(gbg, 5) = "KONC-" Or gbg = "BYGG" Or gbg = "INRIKES" Then
                ' This compares the element's string with the integer 1 through numeric
                ' conversion: "1" matches, and a missing element converts to 0 and does not. A
                ' non-numeric value throws InvalidCastException.
                If xDoc.Root.Element("int_buildservice")?.Value = 1 Then
                    If Left(gbg, 5) = "KONC-" Then
                        sih.GenBusPostingGroup = "KONC-BYGG"
                    Else
                        sih.GenBusPostingGroup = "BYGG"
                    End If
                Else
                    If Left(gbg, 5) = "KONC-" Then
                        sih.GenBusPostingGroup = "KONC-INR"
                    Else
                        sih.GenBusPostingGroup = "INRIKES"
                    End If
                End If
            Else
                sih.GenBusPostingGroup = gbg
            End If


            sih.SellToCustomerName = xDoc.Root.Element("str_assigner")?.Value
            sih.SellToCustomerAddress = xDoc.Root.Element("str_invoice_address1")?.Value
            sih.SellToCustomerAddress2 = xDoc.Root.Element("str_invoice_address2")?.Value
            sih.SellToCity = xDoc.Root.Element("str_invoice_city")?.Value
            sih.BillToPostCode = xDoc.Root.Element("str_invoice_postcode")?.Value
            sih.SellToPostCode = xDoc.Root.Element("str_invoice_postcode")?.Value
            sih.DocumentDate = xDoc.Root.Element("time_date")?.Value
            sih.InvoiceReceiver = "Customer" 'kunden..

            sih.ProjectNo = xDoc.Root.Element("str_project")?.Value
            sih.ProjectManagerCode = xDoc.Root.Element("int_manager")?.Value

            ' The document number comes from the caller's invoice id, not from the XML.
            sih.MelroroNo = CStr(int_invoiceId)
            sih.InvoiceRemark = xDoc.Root.Element("str_invoicemarking")?.Value
            sih.SalespersonCode = ""

            ' An empty array until the collected lines are assigned further down.
            sih.SalesInvoiceLine = New xml.SalesInvoiceListSalesInvoiceHeaderSalesInvoiceLine(-1) {}

            Dim nlist As New List(Of xml.SalesInvoiceListSalesInvoiceHeaderSalesInvoiceLine)
            Dim linesCollection = xDoc.Root.Elements("row")
            Dim lineNo As Integer = 0
            For Each line As XElement In linesCollection
                ' Incremented before use, so the first line gets LineNo 10000.
                lineNo += 1
                Dim siLine As New xml.SalesInvoiceListSalesInvoiceHeaderSalesInvoiceLine
                Try
                    siLine.LineNo = CStr(lineNo * 10000)
                    ' Rows typed "T" get an empty Type. Every other value, including a missing
                    ' element, yields "Item".
                    siLine.Type = IIf(line.Element("str_type_of_row")?.Value = "T", "", "Item")
                    siLine.Number = CStr(line.Element("str_imported_articleno"))
                    siLine.Description = line.Element("str_name")?.Value
                    siLine.Quantity = line.Element("dec_quantity")?.Value
                    siLine.UnitPriceExVat = line.Element("dec_price")?.Value
                    siLine.Amount = line.Element("dec_pricesum")?.Value
                    ' Department and function codes come from the invoice header, so every line
                    ' carries the same dimensions.
                    siLine.DepartmentCode = xDoc.Root.Element("int_office")?.Value
                    siLine.FunctionCode = xDoc.Root.Element("str_project_custom3_xmldata")?.Value
                    siLine.ProjectNumber = line.Element("str_project")?.Value
                    siLine.UnitOfMeasureCode = line.Element("str_unit")?.Value
                    siLine.LineDiscountPct = line.Element("dec_discount")?.Value
                    nlist.Add(siLine)

                Catch ex As Exception

                    Throw
                End Try


            Next
            ' Each root-level int_timereport value is collected into the header's TimereportIdLine
            ' array.
            Dim linesTimereports = xDoc.Root.Elements("int_timereport")
            Dim timereportIdsList As New List(Of String)
            For Each line As XElement In linesTimereports
                timereportIdsList.Add(line.Value)
            Next
            Dim linesInvoices = xDoc.Root.Elements("int_supplierinvoice_documentno")
            Dim invoiceIdsList As New List(Of String)
            For Each line As String In linesInvoices
                timereportIdsList.Add(line)
            Next
            sih.TimereportIdLine = timereportIdsList.ToArray
            sih.SalesInvoiceLine = nlist.ToArray
            res.SalesInvoiceHeader = sih
        Catch ex As Exception
            Throw
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Maps a project into the properties model. Each date parse sits in its own Try that swallows
    ''' the error, so a missing or malformed value leaves that date at DateTime.MinValue. A missing
    ''' element yields Nothing, and the resulting ArgumentNullException lands in the general catch.
    ''' </summary>
    Public Function ProjectMapping(xDoc As XDocument) As PropertyXml
        Dim dtmp, dtma, dtse, dtee As DateTime
        ' The Integer 0 initializer converts to the string "0". That is the post code sent when
        ' reading str_invoice_postcode fails.
        Dim org_no As String = 0
        Dim no As UInt16 = 0
        Try
            dtmp = DateTime.Parse(xDoc.Descendants(XName.Get("time_created")).Value)
        Catch fex As FormatException
        Catch ex As Exception
        End Try
        Try
            dtma = DateTime.Parse(xDoc.Descendants(XName.Get("time_lastinvoice")).Value)
        Catch fex As FormatException
        Catch ex As Exception
        End Try
        Try
            dtse = DateTime.Parse(xDoc.Descendants(XName.Get("time_start")).Value)
        Catch fex As FormatException
        Catch ex As Exception
        End Try
        Try
            dtee = DateTime.Parse(xDoc.Descendants(XName.Get("time_end")).Value)
        Catch fex As FormatException
        Catch ex As Exception
        End Try

        Try
            ' Spaces are removed, so "123 45" becomes "12345".
            org_no = xDoc.Descendants(XName.Get("str_invoice_postcode")).Value.Replace(" ", "")
        Catch fex As FormatException
        Catch ex As Exception
        End Try

        Try
            ' The customer number must fit a UInt16, from 0 to 65535, once spaces are removed.
            ' "70000" overflows, the exception is swallowed, and no stays 0.
            no = UInt16.Parse(xDoc.Descendants(XName.Get("str_no")).Value.Replace(" ", ""))
        Catch fex As FormatException
        Catch ex As Exception

        End Try

        ' str_buyername fills both Contact and Customer_Reference. No, Description, Address and
        ' City are read without parsing, so they are Nothing when absent.
        Dim res = New PropertyXml() With {.No = xDoc.Descendants(XName.Get("str_project")).Value,
                                      .Description = xDoc.Descendants(XName.Get("str_name")).Value,
                                      .Creation_Date = New Creation_Date With {.Value = dtmp, .type = "Edm.DateTime"},
                                      .Finished_Date = New Finished_Date With {.Value = dtma, .type = "Edm.DateTime"},
                                        .Start_Date = New Start_Date With {.Value = dtse, .type = "Edm.DateTime"},
                                         .End_Date = New End_Date With {.Value = dtee, .type = "Edm.DateTime"},
                                         .Address = xDoc.Descendants(XName.Get("str_workingsite")).Value,
                                      .City = xDoc.Descendants(XName.Get("str_city")).Value,
                                      .Contact = xDoc.Descendants(XName.Get("str_buyername")).Value,
                                      .Post_Code = org_no,
                                      .Bill_to_Customer_No = no,
                                      .Customer_Reference = xDoc.Descendants(XName.Get("str_buyername")).Value
                                      }
        Return res
    End Function

    ''' <summary>
    ''' Maps a project sync object to a project record. A non-blank p.str_no wins and is used
    ''' untrimmed. Otherwise the trimmed fallback argument is used. Both p.str_no and the argument
    ''' must be non-Nothing, because Trim is called on each.
    ''' </summary>
    Public Function WorkorderMapping(p As ProjectSyncData, trachCustomerNumber As String) As xml.ProjectListProject
        Dim custNumber As String = trachCustomerNumber.Trim
        If p.str_no.Trim <> "" Then custNumber = p.str_no

        ' int_project1 of 90 or more marks an internal project: CustomerProject "No",
        ' InternalProject True and posting group "internt". For example, 95 gives internal and 10
        ' gives external ("Yes", False, "externt"). FixedTurnover is set when int_debitmethod is
        ' positive. If(x, "") turns a Nothing creation date, dimension 2, job type or business
        ' area into an empty string.
        Return New xml.ProjectListProject With {
            .No = p.str_project,
            .SearchDescription = p.str_workingsite,
            .Description = p.str_workingsite,
            .BillToCustomerNo = custNumber,
            .CreationDate = If(p.time_created, ""),
            .PriceList = p.str_pricelist,
            .StartingDate = p.time_start,
            .EndingDate = p.time_end,
            .Status = p.int_status,
            .GlobalDimension1Code = p.int_office,
            .CustomerProject = IIf(p.int_project1 >= 90, "No", "Yes"),
            .InternalProject = (p.int_project1 >= 90),
            .GlobalDimension2Code = If(p.str_custom3_xmldata, ""),
            .JobPostingGroup = IIf(p.int_project1 >= 90, "internt", "externt"),
            .LastDateModified = p.time_modified,
            .BillToName = p.str_assigner,
            .BillToContact = p.str_invoice_name,
            .BillToAddress = p.str_invoice_address1,
            .BillToAddress2 = p.str_invoice_address2,
            .BillToCity = p.str_city,
            .BillToPostCode = p.str_invoice_postcode,
            .JobType = If(p.str_custom1_xmldata, ""),
            .FixedTurnover = (p.int_debitmethod > 0),
            .ExpectedTurnover = p.int_price,
            .SkadelidtAddress1 = p.str_workingsite,
            .HMWorkAddress = p.str_workingsite,
            .HMWorkCity = p.str_city,
            .SkadelidtContactPerson = p.str_buyername,
            .SkadelidtEMail = p.str_buyeremail,
            .SkadelidtTelefonnummer = p.str_buyerphone,
            .Skadenummer = p.str_invoicemarking,
            .Skadebehandler = p.str_buyername,
            .InvoiceCopyReceiver = "Customer",
            .BusinessArea = If(p.str_customer_category, ""),
            .BusinessAreaDimension = p.int_project1,
            .ProjectManager = p.int_manager
        }
    End Function


    ''' <summary>
    ''' The XML version of the work-order mapping. Unlike ProjectMapping, its numeric parses are not
    ''' guarded: str_project must parse as UInteger, str_no as UShort and int_price as Decimal, or
    ''' the method throws. Customer "yes", posting group "externt", and false internal and
    ''' fixed-turnover flags are constant.
    ''' </summary>
    Public Function WorkorderMapping(xDoc As XDocument) As PropertyXml
        Dim publicProjectNo As UInteger = UInteger.Parse(xDoc.Descendants(XName.Get("str_project")).Value)
        Dim searchDescription As String = xDoc.Descendants(XName.Get("str_workingsite")).Value
        Dim description = xDoc.Descendants(XName.Get("str_workingsite")).Value
        Dim billToNo As UShort = UShort.Parse(xDoc.Descendants(XName.Get("str_no")).Value)
        Dim priceList = xDoc.Descendants(XName.Get("str_pricelist")).Value
        Dim status = xDoc.Descendants(XName.Get("int_status")).Value
        Dim globalDimension1 = xDoc.Descendants(XName.Get("int_office")).Value
        Dim customerProject = "yes"
        Dim internProject = New Internal_Project() With {.Value = False, .type = ""}
        ' Dimension 2 comes from project_custom3, and the job type and business area come from
        ' project_custom1 and project_custom2.
        Dim globalDimension2 = xDoc.Descendants(XName.Get("project_custom3")).Value  'Funktion, t.ex ATA
        Dim jobPostingGroup = "externt"

        Dim billToName = xDoc.Descendants(XName.Get("str_assigner")).Value
        Dim billToAddress = xDoc.Descendants(XName.Get("str_invoice_address1")).Value
        Dim billToAddress2 = xDoc.Descendants(XName.Get("str_invoice_address2")).Value
        Dim billToCity = xDoc.Descendants(XName.Get("str_invoice_city")).Value
        Dim billToPostCode = xDoc.Descendants(XName.Get("str_invoice_postcode")).Value.Replace(" ", "")
        Dim jobType = xDoc.Descendants(XName.Get("project_custom1")).Value

        Dim FixedTurnover = New Fixed_Turnover() With {.Value = False, .type = ""}
        Dim ExpectedTurnover = New Expected_Turnover() With {.Value = Decimal.Parse(xDoc.Descendants(XName.Get("int_price")).Value), .type = ""}
        Dim SkadelidtAddress1 = xDoc.Descendants(XName.Get("str_workingsite")).Value
        Dim HMWorkAddress = xDoc.Descendants(XName.Get("str_workingsite")).Value
        Dim HMWorkCity = xDoc.Descendants(XName.Get("str_city")).Value
        Dim SkadelidtContactPerson = xDoc.Descendants(XName.Get("str_buyername")).Value
        Dim SkadelidtEMail = xDoc.Descendants(XName.Get("str_buyeremail")).Value
        Dim SkadelidtTelefonnummer = xDoc.Descendants(XName.Get("str_buyerphone")).Value
        Dim Skadenummer = xDoc.Descendants(XName.Get("str_invoicemarking")).Value
        Dim Skadebehandler = xDoc.Descendants(XName.Get("str_buyername")).Value
        Dim InvoiceCopyReceiver = "Customer"
        Dim BusinessArea = xDoc.Descendants(XName.Get("project_custom2")).Value
        Dim ProjectManager = xDoc.Descendants(XName.Get("int_manager")).Value
        Dim creationDate As String = xDoc.Descendants(XName.Get("time_created")).Value
        Dim dtCreationDate = Date.MinValue
        ' Declared without a type, so it is an Object that stays Nothing when the date does not
        ' parse. Creation_Date is then left unset, not sent as a default date.
        Dim createDate
        ' TryParse serves only as a validity test, and its output variable is scratch. The value
        ' is parsed again with Date.Parse. VB's And evaluates both operands, and TryParse already
        ' returns False for Nothing.
        If Date.TryParse(creationDate, dtCreationDate) And Not IsNothing(xDoc.Descendants(XName.Get("time_created")).Value) Then
            createDate = New Creation_Date With {.Value = Date.Parse(xDoc.Descendants(XName.Get("time_created")).Value), .type = ""}
        End If


        Dim startingDate
        Dim lastDateModified
        Dim strtingDate As String = xDoc.Descendants(XName.Get("time_start")).Value
        ' The scratch variable is reset before each validity test. Each date element is handled
        ' the same way: included only when it parses.
        dtCreationDate = Date.MinValue
        If Date.TryParse(strtingDate, dtCreationDate) And Not IsNothing(xDoc.Descendants(XName.Get("time_start")).Value) Then
            startingDate = New Starting_Date With {.Value = Date.Parse(xDoc.Descendants(XName.Get("time_start")).Value), .type = ""}
        End If

        Dim endingDate
        Dim lstDateModified2 As String = xDoc.Descendants(XName.Get("time_end")).Value
        dtCreationDate = Date.MinValue
        If Date.TryParse(lstDateModified2, dtCreationDate) And Not IsNothing(xDoc.Descendants(XName.Get("time_end")).Value) Then
            endingDate = New Ending_Date With {.Value = Date.Parse(xDoc.Descendants(XName.Get("time_end")).Value), .type = ""}
        End If

        Dim lstDateModified As String = xDoc.Descendants(XName.Get("project_custom3")).Value
        dtCreationDate = Date.MinValue
        If Date.TryParse(lstDateModified, dtCreationDate) And Not IsNothing(xDoc.Descendants(XName.Get("project_custom3")).Value) Then
            lastDateModified = New Last_Date_Modified With {.Value = Date.Parse(xDoc.Descendants(XName.Get("project_custom3")).Value), .type = ""}
        End If

        Dim res = New PropertyXml() With {.No = publicProjectNo,
                                      .Search_Description = searchDescription,
                                      .Description = description,
                                      .Bill_to_Customer_No = billToNo,
                                      .Creation_Date = createDate,
                                      .Price_List = priceList,
                                      .Starting_Date = startingDate,
                                      .Ending_Date = endingDate,
                                      .Status = status,
                                      .Global_Dimension_1_Code = globalDimension1,
                                      .Customer_Prospect = customerProject,
                                      .Internal_Project = internProject,
                                      .Global_Dimension_2_Code = globalDimension2,
                                      .Job_Posting_Group = jobPostingGroup,
                                      .Last_Date_Modified = lastDateModified,
                                      .Bill_to_Name = billToName,
                                      .Bill_to_Address = billToAddress,
                                      .Bill_to_Address_2 = billToAddress2,
                                      .Bill_to_City = billToCity,
                                      .Bill_to_Post_Code = billToPostCode,
                                      .Job_Type = jobType,
                                      .Fixed_Turnover = FixedTurnover,
                                      .Expected_Turnover = ExpectedTurnover,
                                      .Skadelidt_Address_1 = SkadelidtAddress1,
                                      .HM_Work_Address = HMWorkAddress,
                                      .HM_Work_City = HMWorkCity,
                                      .Skadelidt_Contact_Person = SkadelidtContactPerson,
                                      .Skadelidt_E_Mail = SkadelidtEMail,
                                      .Skadelidt_Telefonnummer = SkadelidtTelefonnummer,
                                      .Skadenummer = Skadenummer,
                                      .Skadebehandler = Skadebehandler,
                                      .Invoice_Receiver = InvoiceCopyReceiver,
                                      .BusinessArea = BusinessArea,
                                      .Project_Manager = ProjectManager
                                      }
        Return res
    End Function

    ''' <summary>
    ''' Builds the purchase invoice header for every status, but adds purchase lines only when
    ''' int_status equals the definitive-booking status. A status equal to the cancellation status
    ''' sets Maculate to "1". If the caller passes the same value for both, both branches apply.
    ''' </summary>
    Public Function SupplierinvoiceMapping(syncData As SupplierinvoiceSyncdata, writebackId As String, supplierinvoiceStatusDefinitivbokad As Integer, supplierinvoiceStatusMakulerad As Integer) As xml.PurchaseInvoice
        Try

            Dim res = New xml.PurchaseInvoice()
            Dim ph = New xml.PurchaseInvoicePurchaseHeader

            ph.DokumentType = syncData.str_type_of_invoice
            ph.No = "" 'Nav did this orginialy.. leave it so its set automatically laeding to problems.
            ph.BuyFromVendorNo = syncData.str_supplier_number
            ph.PostingDate = Left(CStr(Now.Date()), 10)
            ph.DueDate = syncData.str_due_date
            ph.REKYLNO = writebackId
            ' Empty strings count as 0. Total "1250" with VAT "250" gives "1000", and total "1250"
            ' with an empty VAT gives "1250".
            ph.TotalAmount = CStr(Double.Parse(If(syncData.dec_total <> "", syncData.dec_total, "0")) - Double.Parse(If(syncData.dec_vat_amount <> "", syncData.dec_vat_amount, "0")))
            ' dec_total must be numeric here, because this parse has no empty-string fallback.
            ph.TotalAmountInclVAT = CStr(Double.Parse(syncData.dec_total))
            ph.VendorInvoiceNo = syncData.str_invoice_number
            ph.DocumentDate = syncData.str_invoice_date
            ph.KID = syncData.str_organisation_number
            ph.CurrencyCode = syncData.str_currency_code
            ph.URL = syncData.document
            If syncData.int_status = supplierinvoiceStatusMakulerad Then
                ph.Maculate = "1"
            End If


            If syncData.int_status = supplierinvoiceStatusDefinitivbokad Then


                Dim counter As Integer = 1

                Dim pl As New List(Of xml.PurchaseInvoicePurchaseHeaderPurchaseLine)
                For Each row In syncData.row
                    ' int_insertspcs must be an integer string. Rows with 0 are skipped, and since
                    ' counter advances only when a line is added, line numbers stay consecutive.
                    If Integer.Parse(row.int_insertspcs) = 0 Then Continue For
                    Try



                        ' pt is the amount with the charge percentage added: amount "200" with
                        ' chargepercent "10" gives 220. An unparsable or zero percentage leaves
                        ' the amount unchanged. pt is used only as the unit price of project
                        ' lines.
                        Dim pt = Double.Parse(row.dec_amount)
                        Dim percentChargeValue As Double
                        If Double.TryParse(row.dec_chargepercent, percentChargeValue) Then
                            If percentChargeValue <> 0.0 Then
                                percentChargeValue = percentChargeValue / 100
                                pt = pt + pt * percentChargeValue
                            End If
                        End If

                        Dim line = New xml.PurchaseInvoicePurchaseHeaderPurchaseLine
                        line.LineNo = CStr(counter * 10000)
                        line.Number = row.str_account_number
                        line.Type = "Finans"
                        line.Description = row.str_account_text
                        ' All the cost and amount fields carry the raw dec_amount string, without
                        ' the charge surcharge.
                        line.DirectUnitCostExVAT = row.dec_amount
                        line.UnitCost = row.dec_amount
                        line.Amount = row.dec_amount
                        line.AmountInclVAT = row.dec_amount
                        ' Only rows with a project get a unit price and task and expense code
                        ' "120". Excluded rows ("1") get "0" as unit price. str_project must not
                        ' be Nothing, because Trim is called on it.
                        If row.str_project.Trim <> "" Then
                            line.UnitPrice = IIf(row.int_exclude = "1", "0", pt)
                            line.ProjectTaskNo = "120"
                            line.ExpenseCode = "120"
                        End If
                        line.OutstandingAmount = row.dec_amount
                        line.FunctionCode = row.str_profit_centre
                        line.ProjectNumber = row.str_project
                        line.PeriodicStartingDate = row.time_accrual_start_date
                        line.PeriodicTemplateCode = row.int_accrual_months
                        line.PeriodicInterimAccount = row.str_accrual_counter_account
                        ' Sets Additionally on rows that are not excluded and have a debit method
                        ' of "2" or "3", or a project debit method of "1" or "2". Debit "3" on a
                        ' non-excluded row sets the flag; an excluded row never gets it.
                        If row.int_exclude <> "1" And (row.int_debitmethod = "2" Or row.int_debitmethod = "3" Or row.int_project_debitmethod = "1" Or row.int_project_debitmethod = "2") Then
                            line.Additionally = True
                        End If
                        pl.Add(line)
                        counter += 1
                    Catch ex As Exception
                        ' The row error is wrapped here and then wrapped again by the outer catch.
                        ' The final message therefore carries both prefixes, and the original sits
                        ' two InnerException levels down.
                        Throw New Exception($"Error on mapping sync data row to PurchaseLine: {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
                    End Try
                Next
                ph.PurchaseLine = pl.ToArray
            End If
            res.PurchaseHeader = ph
            Return res
        Catch ex As Exception
            Throw New Exception($"Error on mapping sync data to PurchaseInvoice: {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
        End Try

    End Function


    ''' <summary>
    ''' Reads the first matching element for each field. Amount is dec_total, and the amount
    ''' including VAT adds dec_vat_amount, so 1000 and 250 give 1250. A missing or unparsable date
    ''' or amount throws.
    ''' </summary>
    Public Function SupplierinvoiceMapping(xDoc As XDocument) As xml.properties
        Return New xml.properties() _
            With {
            .Document_Date = New xml.Document_Date() With {.type = "Edm.DateTime", .Value = DateTime.Parse(xDoc.Descendants(XName.Get("str_invoice_date")).Value)},
            .Buy_from_Vendor_Name = xDoc.Descendants(XName.Get("str_supplier_name")).Value,
            .Amount = New xml.Amount() With {.type = "Edm.Decimal", .Value = Decimal.Parse(xDoc.Descendants(XName.Get("dec_total")).Value)},
            .Vendor_Invoice_No = xDoc.Descendants(XName.Get("str_invoice_number")).Value,
            .Amount_Including_VAT = New xml.Amount_Including_VAT() With {.type = "Edm.Decimal", .Value = (Decimal.Parse(xDoc.Descendants(XName.Get("dec_total")).Value) + Decimal.Parse(xDoc.Descendants(XName.Get("dec_vat_amount")).Value))}
        }
    End Function

    ''' <summary>
    ''' Maps one sync row to a properties record. str_account_number must convert with CInt, and
    ''' dec_amount with CDec, or the method throws. Job_Task_No is taken from int_workorder.
    ''' </summary>
    Public Function SupplierinvoiceLindeMapping(row As SupplierinvoiceSyncdataRow) As xml.properties
        Return New xml.properties() _
            With {
            .Document_Type = "Invoice",
            .No = CInt(row.str_account_number),
            .Job_No = row.str_project,
            .Job_Task_No = row.int_workorder,
            .Amount = New xml.Amount() With {.type = "Edm.Decimal", .Value = CDec(row.dec_amount)}
        }
    End Function

    ''' <summary>
    ''' The same mapping read from an element. Each field takes the first matching descendant of
    ''' xElement.
    ''' </summary>
    Public Function SupplierinvoiceLindeMapping(xElement As XElement) As xml.properties
        Return New xml.properties() _
            With {
            .Document_Type = "Invoice",
            .No = CInt(xElement.Descendants(XName.Get("str_account_number")).Value),
            .Job_No = xElement.Descendants(XName.Get("str_project")).Value,
            .Job_Task_No = xElement.Descendants(XName.Get("int_workorder")).Value,
            .Amount = New xml.Amount() With {.type = "Edm.Decimal", .Value = CDec(xElement.Descendants(XName.Get("dec_amount")).Value)}
        }
    End Function


    ''' <summary>
    ''' Posts xmlString unchanged as UTF-8 text/xml, with no escaping or SOAP envelope, unlike the
    ''' synchronous MakeRequest. HttpClient does not throw on error status codes, so callers must
    ''' check the returned response. By default PostAsync buffers the content, so it stays readable
    ''' after the client is disposed.
    ''' </summary>
    Public Async Function MakeRequestAsync(requestUrl As String, xmlString As String) As Task(Of HttpResponseMessage)
        Try
            Dim handler As HttpClientHandler = GetHttpClientHandler()
            Using client = New HttpClient(handler)
                Dim content = New StringContent(xmlString, System.Text.Encoding.UTF8, "text/xml; charset=utf-8")
                Dim result = Await client.PostAsync(requestUrl, content)
                Return result
            End Using

        Catch ex As Net.WebException
            ' Both handlers log the message through the callback and then rethrow it wrapped, with
            ' the original as InnerException.
            Dim msg As String = $"Error on webrequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}"
            _log.Invoke(msg)
            Throw New Exception(msg, ex)

        Catch ex As Exception
            Dim msg As String = $"Error in MakeRequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}"
            _log.Invoke(msg)
            Throw New Exception(msg, ex)

        End Try

    End Function

    ''' <summary>
    ''' A GET overload with the same handler and credentials as MakeRequestAsync. It returns the
    ''' response whatever its status. Unlike MakeRequestAsync, it wraps errors without logging them.
    ''' </summary>
    Public Async Function MakeRequest(requestUrl As String) As Task(Of HttpResponseMessage)

        Try

            Dim handler As HttpClientHandler = GetHttpClientHandler()
            Using client = New HttpClient(handler)
                Dim result = Await client.GetAsync(requestUrl)
                Return result
            End Using

        Catch ex As Net.WebException
            Throw New Exception($"Error on webrequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)

        Catch ex As Exception
            Throw New Exception($"Error in MakeRequest {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)

        End Try

    End Function


End Class
End Namespace
