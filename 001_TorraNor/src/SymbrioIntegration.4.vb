' Defines the data shapes used to exchange article and invoice data with Symbrio, all nested in
' one module. Article rows arrive as tab-separated text: SymbrioArticle keeps the raw values of
' one row and finds a value by its position in a shared list of column names. SymbrioArticle2
' offers similar columns as typed properties but has no parsing of its own. Invoices arrive as
' XML: SymbrioExtInvoice.FromXml passes an XDocument to a serializer from CreateSerializer and
' returns an object holding a Routing and an InvoiceHead, which carries invoice identifiers as
' plain strings.
Imports System.Xml.Serialization
Imports System.Xml.Linq
Imports System.Xml
Imports System.Web
Imports System.Web.Services
Imports System.IO.Path
Imports Ionic.Zip
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft
Imports System.Net.Http
Imports System.Net.Http.Headers

Partial Public Module SymbrioIntegration
#Region "Main Class Integrations"

#Region "Article"

    ''' <summary>
    ''' Plain property bag for one article with typed prices, flags and dates; whatever fills it
    ''' must convert each text value itself.
    ''' </summary>
    Public Class SymbrioArticle2

        Public Property Purchaser As String

        Public Property Supplier As String

        Public Property AgreementNo As String

        Public Property ArtcleNo As String

        Public Property BranchNo As String

        Public Property Ean As String

        Public Property ArticleName As String

        Public Property ArticleBrandName As String

        Public Property ArticlePrice As Double

        Public Property Discount As Double

        Public Property ArtcleNetPrice As Double

        Public Property Ediscount As Double

        Public Property Discount2 As Double

        Public Property Discount3 As Double

        Public Property Discount4 As Double

        Public Property Discount5 As Double

        Public Property Discount6 As Double

        Public Property AssortedArticle As Boolean

        Public Property Assortment As String

        Public Property ClassifiedArticle As Boolean

        Public Property SalesUnitMeasurement As String

        Public Property PackageMeasurement As String

        Public Property MinimalQuantity As Double

        Public Property TechnicalDescription As String

        Public Property StoredArticle As Boolean

        Public Property InStockQuantity As Double

        Public Property BranchCode As String

        Public Property OriginCategoryCode As String

        Public Property Url As String

        Public Property Url2 As String

        Public Property Url3 As String

        Public Property Currency As String

        Public Property BonusArtcle As Boolean

        Public Property StatGroupNo1 As String

        Public Property StatGroupNo2 As String

        Public Property AlternativeUnitMeasurement As String

        Public Property Xreference As String

        Public Property RebateGroupNo As String

        Public Property AccoutRef1 As String

        Public Property LeadTime As Integer

        ''' <summary>
        ''' Date is a value type, so PriceValidTo and ExpiryDate hold the default Date value when
        ''' never set, not Nothing.
        ''' </summary>
        Public Property PriceValidTo As Date

        Public Property ImageFile As String

        Public Property Scale1Quantity As Double

        Public Property Scale1NetPrice As Double

        Public Property Scale2Quantity As Double

        Public Property Scale2NetPrice As Double

        Public Property Scale3Quantity As Double

        Public Property Scale3NetPrice As Double

        Public Property Scale4Quantity As Double

        Public Property Scale4NetPrice As Double

        Public Property ArticleNameSynonyms As String

        Public Property SecuritySheet As String

        Public Property ReplacementArticleNo As String

        Public Property ExpiryDate As Date

        Public Property AlternativeArticleNo As String

        Public Property OtherPrice1 As Double

        Public Property OtherPrice2 As Double
    End Class

    Public Class SymbrioArticle
        ''' <summary>
        ''' Column names in the order their values appear in a row: 60 entries, including two
        ''' trailing empty names, so a row must split into exactly 60 values (59 tabs). Because the
        ''' list is Shared and writable, every instance uses it, and changing it changes how every
        ''' existing row resolves names. A lookup of an empty name finds the first empty entry,
        ''' index 58.
        ''' </summary>
        Public Shared Property FieldNames As String() = New String() {"Purchaser", "Supplier", "AgreementNo", "ArticleNo", "BranchNo", "Ean", "ArticleName", "ArticleBrandName", "ArticlePrice", "Discount", "ArticleNetPrice", "Ediscount", "Discount2", "Discount3", "Discount4", "Discount5", "Discount6", "AssortedArticle", "Assortment", "ClassifiedArticle", "SalesUnitMeasurement", "PackageMeasurement", "MinimalQuantity", "TechnicalDescription", "StoredArticle", "InStockQuantity", "BranchCode", "OriginCategoryCode", "Url", "Url2", "Url3", "Currency", "BonusArtcle", "StatGroupNo1", "StatGroupNo2", "AlternativeUnitFactor", "AlternativeUnitMeasurement", "Xreference", "RebateGroupNo", "AccoutRef1", "LeadTime", "PriceValidTo", "ImageFile", "Scale1Quantity", "Scale1NetPrice", "Scale2Quantity", "Scale2NetPrice", "Scale3Quantity", "Scale3NetPrice", "Scale4Quantity", "Scale4NetPrice", "ArticleNameSynonyms", "SecuritySheet", "ReplacementArticleNo", "ExpiryDate", "AlternativeArticleNo", "OtherPrice1", "OtherPrice2", "", ""}

        ''' <summary>
        ''' Raw text values of one row, in the same order as FieldNames; it stays Nothing after the
        ''' parameterless constructor, so Field has nothing to read until it is set.
        ''' </summary>
        Public Property FieldDataArray As String()

        Public Sub New()

        End Sub

        Public Sub New(articleLine As String)

            ' Values are kept exactly as split, with no trimming or type conversion, and an empty
            ' column gives an empty string rather than Nothing.
            Dim dataFields As String() = articleLine.Split(vbTab)

            ' Generic names are built only when the shared list has been set to Nothing or
            ' emptied; for example, a 3-value row then yields Field0 to Field2, and from then on
            ' every row must have 3 values.
            If IsNothing(FieldNames) OrElse FieldNames.Count = 0 Then
                FieldNames = Enumerable.Range(0, dataFields.Count).Select(Function(i) String.Format("Field{0}", i)).ToArray
            End If

            ' A row whose value count differs from the name count is rejected; for example, 58
            ' tabs give 59 values against 60 names and throw, so values can never shift against
            ' their names.
            If Not dataFields.Count = FieldNames.Count Then
                Throw New Exception("Number of field names must match the number of field data points")
            End If

            Me.FieldDataArray = dataFields

        End Sub

        ''' <summary>
        ''' Returns a value by finding the name's position in FieldNames and reading the same
        ''' position in this row. Matching is case-sensitive, and an unknown name throws instead of
        ''' returning Nothing. For example, Field("Ean") finds index 5 and returns the sixth
        ''' tab-separated value.
        ''' </summary>
        Public Function Field(fieldName As String) As String
            If Not FieldNames.Contains(fieldName) Then
                Throw New Exception("Object does not contain the field " & fieldName)
            Else
                Dim fieldLoc = Array.IndexOf(FieldNames, fieldName)
                Return FieldDataArray(fieldLoc)
            End If
        End Function

    End Class

#End Region

#Region "Invoice extension"
    ''' <summary>
    ''' Root object of an extended invoice document, holding its routing data and invoice head.
    ''' </summary>
    Public Class SymbrioExtInvoice


        Public Property Routing As SymbrioRouting

        Public Property InvoiceHead As SymbrioInvoiceHead
        ''' <summary>
        ''' Passes the extended-invoice namespace, this type and the root name SymbrioExtInvoice to
        ''' CreateSerializer, then deserializes through a reader over the given document.
        ''' </summary>
        Public Shared Function FromXml(xDoc As XDocument) As SymbrioExtInvoice
            Dim ns As New XmlSerializerNamespaces
            ns.Add("ns0", "http://www.symbrio.com/schemas/symbriomainprojectin20133")
            Dim rdr As XmlReader = xDoc.CreateReader
            Dim invoice As New SymbrioExtInvoice

            Try
                ' Any exception from building the serializer or deserializing is swallowed. The
                ' method then returns the empty instance created above, with Routing and
                ' InvoiceHead left Nothing, so a Nothing InvoiceHead may mean either a failed
                ' parse or a document without that element.
                invoice = CType(CreateSerializer("http://www.symbrio.com/schemas/symbrioextinvoiceOut_ver20151", GetType(SymbrioExtInvoice), "SymbrioExtInvoice").Deserialize(rdr), SymbrioExtInvoice)

            Catch ex As Exception

            End Try


            Return invoice

        End Function


    End Class
    Partial Public Class SymbrioInvoiceHead

        ''' <summary>
        ''' Backing fields for the four properties below; the setters do no validation, so any
        ''' value, including Nothing, is stored as given.
        ''' </summary>
        Private _SupplierInvoiceNo As String


        Private _InvoiceId As String

        Private _InvoiceType As String

        Private _InvoiceStatus As String

        Public Property SupplierInvoiceNo As String
            Get
                Return _SupplierInvoiceNo
            End Get
            Set(value As String)
                _SupplierInvoiceNo = value
            End Set
        End Property

        Public Property InvoiceId As String
            Get
                Return _InvoiceId
            End Get
            Set(value As String)
                _InvoiceId = value
            End Set
        End Property

        Public Property InvoiceType As String
            Get
                Return _InvoiceType
            End Get
            Set(value As String)
                _InvoiceType = value
            End Set
        End Property

        Public Property InvoiceStatus As String
            Get
                Return _InvoiceStatus
            End Get
            Set(value As String)
                _InvoiceStatus = value
            End Set
        End Property
    End Class
#End Region
#End Region

End Module
