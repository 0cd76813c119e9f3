' Maps a namespaced Symbrio invoice XML document onto the header and row objects of an EDI import
' framework, and declares plain property classes for the invoice head, its lines and an account
' line. The header classes expect the whole XML document as the first string of the first header
' line. They parse it, call SymbrioExtInvoice.FromXml on it, then copy single fields from the
' first InvoiceHead element into inherited properties. Their predicate methods parse a raw line
' again and test one element by case-insensitive substring match. Row classes receive an XNode and
' read the article, price, quantity and unit from it; the invoice and order variants differ only
' in which head elements supply the date, marking and order number.
Imports System.Web.Script.Serialization
Imports System.Xml.Linq
Imports JalraTor
Imports CalraTo


Partial Public Module SymbrioIntegration

    
    Partial Public Class SymbrioInvoiceHead
        ''' <summary>
        ''' Plain data holder with no validation: unset Date properties stay Date.MinValue and unset
        ''' Double properties stay 0.
        ''' </summary>
        Public Property InvoiceDate As Date
        Public Property ArrivalDate As Date
        Public Property InvoiceDueDate As Date
        Public Property TotalSum As Double
        Public Property VatSum As Double
        Public Property NetSum As Double
        Public Property NetAjustment As Double
        Public Property Currency As String
        Public Property PaymentReference As String
        Public Property AccountHolder1 As String
        Public Property AccountHolder2 As String

        Public Property PurchaserCompanyCode As String
        Public Property PurchaserCompanyName As String
        Public Property PurchaserIdentification As String
        Public Property PurchaserDivisionCode As String
        Public Property PurchaserAddress As String
        Public Property PurchaserPostalCode As String
        Public Property PurchaserCity As String
        Public Property PurchaserCountry As String

        Public Property SupplierIdentification As String
        Public Property SupplierCompanyName As String
        Public Property SupplierAddress As String
        Public Property SupplierPostalCode As String
        Public Property SupplierCity As String
        Public Property SupplierCountry As String

        Public Property DeliveryReceiver As String
        Public Property DeliveryAddress As String
        Public Property DeliveryPostalCode As String
        Public Property DelivetCity As String
        Public Property DeliveryCountry As String

        Public Property PurchaserReference As String
        Public Property SupplierNote As String
        Public Property InvoiceSourse As String
        Public Property OrderHeadId As String
        Public Property SupplierOrderNo As String
        Public Property SupplierDeliveryNoteNo As String
        Public Property OrderType As String
        Public Property WorkorderNo As String

        ''' <summary>
        ''' XmlElement on a list makes XmlSerializer write each item as a repeated InvoiceLine
        ''' element directly inside the head, with no wrapping element named after the property.
        ''' </summary>
        <Xml.Serialization.XmlElement("InvoiceLine")>
        Public Property InvoiceLineList As List(Of SymbrioInvoicLine)
    End Class

    ''' <summary>
    ''' One invoice line; AccountLine stays Nothing until something assigns it.
    ''' </summary>
    Public Class SymbrioInvoicLine
        Public Property InvoiceLineId As String
        Public Property ArticleNo As String
        Public Property ArticleBranchNo As String
        Public Property ArticleName As String
        Public Property Quantity As Double
        Public Property QuantityMeasurement As String
        Public Property DeliveryDate As Date
        Public Property NetPrice As Double
        Public Property LineSum As Double
        Public Property Vat As Double
        Public Property BranchName As String
        Public Property SupplierNote As String
        Public Property OrderLinePosition As String

        Public Property AccountLine As SymbrioAccountLine

    End Class


    Partial Public Class SymbrioInvoiceEdiHeader
        Inherits MelroroEdiImport.EdiHeader

        ''' <summary>
        ''' headerLines.First.First must hold the complete XML text; an empty outer list or an empty
        ''' first array makes First throw InvalidOperationException, and malformed XML makes
        ''' XDocument.Parse throw.
        ''' </summary>
        Public Overrides Sub Parser(ByVal headerLines As List(Of String()))
            Dim _skrLines As String
            Dim doc As XDocument = New XDocument()

            _skrLines = headerLines.First.First
            doc = XDocument.Parse(_skrLines)

            SymbrioExtInvoice.FromXml(doc)
            Dim iheadlines As IEnumerable(Of XElement) = doc.Root.Descendants(XName.Get("Routing", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

            Dim isheadLines As IEnumerable(Of XElement) = doc.Root.Descendants(XName.Get("InvoiceHead", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))
            Dim ilineLines As IEnumerable(Of XElement) = doc.Root.Descendants(XName.Get("InvoiceLine", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

            ' Value on a Descendants sequence gives the first match's text, or Nothing if there is
            ' none; appending "" turns Nothing into "", and CDate("") then throws, so a head
            ' without InvoiceDate fails the whole parse. CDate uses the current culture, so an ISO
            ' text such as 2016-03-01 parses but ambiguous day/month forms depend on the machine.
            Me.Date = CDate(isheadLines.First.Descendants(XName.Get("InvoiceDate", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & "")
            Me.OurRef = isheadLines.First.Descendants(XName.Get("PurchaserReference", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""
            ' XName matching is exact and case-sensitive, so the element name must match the
            ' document's spelling letter for letter; a missing element gives an empty string
            ' rather than an error.
            Me.OurMarking = isheadLines.First.Descendants(XName.Get("WorkOrderNo", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""

            Me.OrderNumber = isheadLines.First.Descendants(XName.Get("OrderHeadNo", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""

            Me.OurRef = isheadLines.First.Descendants(XName.Get("PurchaserReference", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""
            Me.Suppliername = isheadLines.First.Descendants(XName.Get("SupplierCompanyName", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""


        End Sub

        ''' <summary>
        ''' Only the first PurchaserCompanyCode is tested. If the line has none, Value is Nothing
        ''' and ToLower throws NullReferenceException. An empty test string always matches. For
        ''' example, code AB123 with test b12 gives True.
        ''' </summary>
        Public Overrides Function CustomerNumberPredicate(ByVal line As String, ByVal customerNumberTest As String) As Boolean
            Dim doc1 As XDocument = New XDocument()

            doc1 = XDocument.Parse(line)
            Dim lines As IEnumerable(Of XElement) = doc1.Root.Descendants(XName.Get("PurchaserCompanyCode", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

            Return lines.Value.ToLower.Contains(customerNumberTest.ToLower)
        End Function

        ''' <summary>
        ''' Passes the lines through unchanged, so the header parser sees the file exactly as read.
        ''' </summary>
        Public Overrides Function PreProcessEdiFile(ByVal fileLines As String()) As String()
            Return fileLines
        End Function

        ''' <summary>
        ''' Despite the parameter name, the test runs against SupplierIdentification, not
        ''' SupplierCompanyName, with the same first-match, case-insensitive substring and
        ''' Nothing-throws behaviour as the customer predicate.
        ''' </summary>
        Public Overrides Function SupplierNamePredicate(ByVal line As String, ByVal supplierNameTest As String) As Boolean
            Dim doc1 As XDocument = New XDocument()

            doc1 = XDocument.Parse(line)
            Dim lines As IEnumerable(Of XElement) = doc1.Root.Descendants(XName.Get("SupplierIdentification", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

            Return lines.Value.ToLower.Contains(supplierNameTest.ToLower)


        End Function
    End Class


    Partial Public Class SymbrioInvoiceEdiRow
        Inherits MelroroEdiImport.EdiRow

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Serializes the node to text and loads it into an XmlDocument; FirstChild is then the
        ''' element itself. The XmlNode overload of Parser turns it back into an XElement, so the
        ''' row is filled during construction.
        ''' </summary>
        Public Sub New(row As XNode)
            MyBase.New()
            Dim xd As Xml.XmlDocument

            xd = New Xml.XmlDocument
            xd.LoadXml(row.ToString)

            Dim skrRAD As Xml.XmlNode
            skrRAD = xd.FirstChild

            Parser(skrRAD)

        End Sub

        ''' <summary>
        ''' The line-array form is not supported for this format; rows must be built from XML.
        ''' </summary>
        Public Overrides Sub Parser(ByVal rowLines As List(Of String()))
            Throw New NotImplementedException()
        End Sub

        Public Overrides Sub Parser(ByVal rowLines As Xml.XmlNode)
            Dim work As XElement
            work = XElement.Parse(rowLines.OuterXml)
            ' Without the appended "", a missing ArticleNo or ArticleName leaves the property
            ' Nothing rather than empty.
            Me.ArtNo = work.Descendants(XName.Get("ArticleNo", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value
            Me.Description = work.Descendants(XName.Get("ArticleName", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value
            ' These toSQLdec results are overwritten two statements later, so the values that
            ' remain come from Double.Parse.
            Me.Pricebuy = CDbl(toSQLdec(Replace(work.Descendants(XName.Get("NetPrice", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value, ".", ",")))
            Me.Qty = CDbl(toSQLdec(Replace(work.Descendants(XName.Get("Quantity", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value, ".", ",")))
            ' The decimal point is swapped for a comma before parsing, so 12.50 becomes 12,50.
            ' Double.Parse reads that as 12.5 only under a culture whose decimal separator is a
            ' comma; where the comma is a group separator, it becomes 1250.
            Me.Pricebuy = Double.Parse(Replace(work.Descendants(XName.Get("NetPrice", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value, ".", ","))
            Me.Qty = Double.Parse(Replace(work.Descendants(XName.Get("Quantity", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value, ".", ","))
            Me.Unit = work.Descendants(XName.Get("QuantityMeasurement", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value
        End Sub
    End Class

    Partial Public Class SymbrioOrderEdiHeader
        Inherits MelroroEdiImport.EdiHeader

        ''' <summary>
        ''' Same flow as the invoice header, still reading from InvoiceHead, but the date comes from
        ''' ArrivalDate, the marking from AccountRef and the order number from OrderHeadID.
        ''' </summary>
        Public Overrides Sub Parser(ByVal headerLines As List(Of String()))
            Dim _skrLines As String
            Dim doc As XDocument = New XDocument()

            _skrLines = headerLines.First.First
            doc = XDocument.Parse(_skrLines)

            SymbrioExtInvoice.FromXml(doc)
            Dim iheadlines As IEnumerable(Of XElement) = doc.Root.Descendants(XName.Get("Routing", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

            Dim isheadLines As IEnumerable(Of XElement) = doc.Root.Descendants(XName.Get("InvoiceHead", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))
            Dim ilineLines As IEnumerable(Of XElement) = doc.Root.Descendants(XName.Get("InvoiceLine", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

            ' An empty or missing ArrivalDate makes CDate throw, exactly as InvoiceDate does for
            ' invoices.
            Me.Date = CDate(isheadLines.First.Descendants(XName.Get("ArrivalDate", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & "")
            Me.OurRef = isheadLines.First.Descendants(XName.Get("PurchaserReference", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""
            Me.OurMarking = isheadLines.First.Descendants(XName.Get("AccountRef", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""

            Me.OrderNumber = isheadLines.First.Descendants(XName.Get("OrderHeadID", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""

            Me.Suppliername = isheadLines.First.Descendants(XName.Get("SupplierCompanyName", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value & ""


        End Sub

        ''' <summary>
        ''' Identical to the invoice header's test: the first PurchaserCompanyCode, case-insensitive
        ''' substring, throwing when the element is absent.
        ''' </summary>
        Public Overrides Function CustomerNumberPredicate(ByVal line As String, ByVal customerNumberTest As String) As Boolean
            Dim doc1 As XDocument = New XDocument()

            doc1 = XDocument.Parse(line)
            Dim lines As IEnumerable(Of XElement) = doc1.Root.Descendants(XName.Get("PurchaserCompanyCode", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

            Return lines.Value.ToLower.Contains(customerNumberTest.ToLower)
        End Function

        Public Overrides Function PreProcessEdiFile(ByVal fileLines As String()) As String()
            Return fileLines
        End Function

        ''' <summary>
        ''' Matches against SupplierIdentification, just as the invoice header does.
        ''' </summary>
        Public Overrides Function SupplierNamePredicate(ByVal line As String, ByVal supplierNameTest As String) As Boolean
            Dim doc1 As XDocument = New XDocument()

            doc1 = XDocument.Parse(line)
            Dim lines As IEnumerable(Of XElement) = doc1.Root.Descendants(XName.Get("SupplierIdentification", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151"))

            Return lines.Value.ToLower.Contains(supplierNameTest.ToLower)


        End Function
    End Class

    Partial Public Class SymbrioOrderEdiRow
        Inherits MelroroEdiImport.EdiRow

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Builds the row through the same XNode to XmlDocument to XElement round trip as the
        ''' invoice row.
        ''' </summary>
        Public Sub New(row As XNode)
            MyBase.New()
            Dim xd As Xml.XmlDocument

            xd = New Xml.XmlDocument
            xd.LoadXml(row.ToString)

            Dim skrRAD As Xml.XmlNode
            skrRAD = xd.FirstChild

            Parser(skrRAD)

        End Sub

        Public Overrides Sub Parser(ByVal rowLines As List(Of String()))
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Field mapping is the same as for invoice rows, including the decimal-point-to-comma
        ''' replacement and the later Double.Parse values replacing the toSQLdec ones.
        ''' </summary>
        Public Overrides Sub Parser(ByVal rowLines As Xml.XmlNode)
            Dim work As XElement
            work = XElement.Parse(rowLines.OuterXml)
            Me.ArtNo = work.Descendants(XName.Get("ArticleNo", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value
            Me.Description = work.Descendants(XName.Get("ArticleName", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value
            Me.Pricebuy = CDbl(toSQLdec(Replace(work.Descendants(XName.Get("NetPrice", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value, ".", ",")))
            Me.Qty = CDbl(toSQLdec(Replace(work.Descendants(XName.Get("Quantity", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value, ".", ",")))
            Me.Pricebuy = Double.Parse(Replace(work.Descendants(XName.Get("NetPrice", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value, ".", ","))
            Me.Qty = Double.Parse(Replace(work.Descendants(XName.Get("Quantity", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value, ".", ","))
            Me.Unit = work.Descendants(XName.Get("QuantityMeasurement", "http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151")).Value


        End Sub
    End Class

   

    Partial Public Class SymbrioAccountLine

        ''' <summary>
        ''' Amount defaults to 0 and the authorizer names to Nothing when not set.
        ''' </summary>
        Public Property Amount As Double
        Public Property AuthorizerFirstName As String
        Public Property AuthorizerLastName As String

    End Class

End Module
