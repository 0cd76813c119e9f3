' Holds one sales invoice header as XmlSerializer reads it from or writes it to XML. Each simple
' child element maps to a string property, while the invoice's lines and time-report entries are
' repeated child elements. All values stay as raw text, so any date, amount or flag conversion
' happens in the calling code.
Namespace Dynamics.Nav.Models.xml
''' <summary>
''' AnonymousType:=True keeps this class from being exposed as a named XML schema type, so it
''' matches an element whose type is declared inline inside the enclosing list.
''' </summary>
<System.Xml.Serialization.XmlType(AnonymousType:=True)>
Public Class SalesInvoiceListSalesInvoiceHeader

    ''' <summary>
    ''' Properties without an XmlElement attribute use their own name as the element name, so
    ''' renaming one changes which element it binds to. Each property starts as an empty string, so
    ''' a field missing from the input reads as "" rather than Nothing.
    ''' </summary>
    Public Property SellToCustomerNo As String = ""
    Public Property No As String = ""
    Public Property DueDate As String = ""
    Public Property BillToCustomerNo As String = ""
    Public Property BillToCustomerName As String = ""
    Public Property BillToCustomerName2 As String = ""
    Public Property BillToCustomerAddress As String = ""
    Public Property BillToCustomerAddress2 As String = ""
    Public Property BillToCity As String = ""
    Public Property BillToContact As String = ""
    Public Property YourReference As String = ""
    Public Property ShipToCode As String = ""
    Public Property ShipToName As String = ""
    Public Property ShipToName2 As String = ""
    Public Property ShipToAddress As String = ""
    Public Property ShipToAddress2 As String = ""
    Public Property ShipToCity As String = ""
    Public Property ShipToContact As String = ""
    ''' <summary>
    ''' Dates stay unparsed strings in whatever format the source sends, so callers must parse them
    ''' before comparing or sorting.
    ''' </summary>
    Public Property PostingDate As String = ""
    Public Property PostingDescription As String = ""
    Public Property PaymentTermsCode As String = ""
    Public Property ShortcutDimension1Code As String = ""
    Public Property ShortcutDimension2Code As String = ""
    Public Property CustomerPostingGroup As String = ""
    Public Property CurrencyCode As String = ""
    Public Property CustomerPriceGroup As String = ""
    Public Property LanguageCode As String = ""
    Public Property SalespersonCode As String = ""
    Public Property Comment As String = ""
    Public Property NoPrinted As String = ""
    Public Property OnHold As String = ""
    ''' <summary>
    ''' Amounts are also text, so callers convert them, and the parse must match the number format
    ''' the source uses.
    ''' </summary>
    Public Property TotalAmount As String = ""
    Public Property TotalAmountIncludingVAT As String = ""
    Public Property VATRegistrationNo As String = ""
    Public Property ReasonCode As String = ""
    Public Property GenBusPostingGroup As String = ""
    Public Property SellToCustomerName As String = ""
    Public Property SellToCustomerName2 As String = ""
    Public Property SellToCustomerAddress As String = ""
    Public Property SellToCustomerAddress2 As String = ""
    Public Property SellToCity As String = ""
    Public Property SellToContact As String = ""
    Public Property BillToPostCode As String = ""
    Public Property BillToCounty As String = ""
    Public Property BillToCountryRegionCode As String = ""
    Public Property SellToPostCode As String = ""
    Public Property SellToCounty As String = ""
    Public Property SellToCountryRegionCode As String = ""
    Public Property ShipToPostCode As String = ""
    Public Property ShipToCounty As String = ""
    Public Property ShipToCountryRegionCode As String = ""
    Public Property DocumentDate As String = ""
    Public Property ExternalDocumentNo As String = ""
    Public Property UserID As String = ""
    Public Property DimensionSetID As String = ""
    Public Property SellToContactNo As String = ""
    Public Property BillToContactNo As String = ""
    Public Property GLNNo As String = ""
    Public Property AccountCode As String = ""
    Public Property EInvoiceCreated As String = ""
    Public Property EInvoice As String = ""
    Public Property Factoring As String = ""
    Public Property In4moInvoice As String = ""
    Public Property FixedAmountInvoice As String = ""
    Public Property InvoiceReceiver As String = ""
    Public Property InvoiceCopy As String = ""
    Public Property InvoiceCopyReceiver As String = ""
    Public Property InvoiceType As String = ""
    Public Property InvoiceCopyType As String = ""
    Public Property ProjectNo As String = ""
    Public Property MainProjectNo As String = ""
    Public Property ProjectManagerCode As String = ""
    Public Property MelroroNo As String = ""
    Public Property CreatedTimestamp As String = ""
    Public Property InvoiceRemark As String = ""

    ''' <summary>
    ''' There is no wrapper element, so each SalesInvoiceLine child directly under the header
    ''' becomes one array entry, in document order.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("SalesInvoiceLine")>
    Public Property SalesInvoiceLine() As SalesInvoiceListSalesInvoiceHeaderSalesInvoiceLine()

    ''' <summary>
    ''' The property name differs from the element name. The XML binds to TimereportLine elements,
    ''' and each one is read as one plain string.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("TimereportLine")>
    Public Property TimereportIdLine() As String()
End Class
End Namespace
