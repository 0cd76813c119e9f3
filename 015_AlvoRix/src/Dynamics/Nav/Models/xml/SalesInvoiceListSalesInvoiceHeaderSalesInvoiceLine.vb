' Holds one invoice line as plain text fields, so that XmlSerializer can read it from or write it
' to an XML element with one child element per property. The constructor sets every property to an
' empty string. A freshly built line therefore serializes each field as an empty element, and a
' parsed line keeps "" for any child element the XML lacks. Every value stays a String, including
' quantities, amounts, percentages and dates. Nothing here parses, rounds or checks them, so
' callers that compute with these values must convert them and decide how to treat "".
Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models.xml

    ''' <summary>
    ''' AnonymousType:=True makes XmlSerializer describe this type inline where it is used rather
    ''' than as a named type. The class name is never written to the XML; the element name comes
    ''' from whichever member holds the line.
    ''' </summary>
    <XmlType(AnonymousType:=True)> _
    Public Class SalesInvoiceListSalesInvoiceHeaderSalesInvoiceLine

        ''' <summary>
        ''' XmlSerializer creates instances through this parameterless constructor before it fills
        ''' members from the XML, so these defaults remain for any element missing from the input.
        ''' Setting "" rather than leaving Nothing matters on output: XmlSerializer skips a String
        ''' member that is Nothing but writes an empty element for "". Each field set here therefore
        ''' appears in written XML unless a caller later sets it to Nothing.
        ''' </summary>
        Public Sub New()
            DocumentType = ""
            SellToCustomerNumber = ""
            DocumentNo = ""
            LineNo = ""
            Type = ""
            Number = ""
            Description = ""
            Description2 = ""
            UnitOfMeasure = ""
            Quantity = ""
            UnitPriceExVat = ""
            UnitCostLCY = ""
            VATPct = ""
            Amount = ""
            AmountInclVAT = ""
            OutstandingAmount = ""
            DepartmentCode = ""
            FunctionCode = ""
            ProjectNumber = ""
            ' CurrencyCode_ keeps its trailing underscore in the XML. With no XmlElement
            ' attribute, the element name is the property name exactly as written, so renaming any
            ' property in this class changes the element it maps to.
            CurrencyCode_ = ""
            ProjectTaskNo = ""
            UnitOfMeasureCode = ""
            ShipmentDate = ""
            VATCode = ""
            PeriodicTemplateCode = ""
            PeriodicStartingDate = ""
            ExpenseCode = ""
            LineDiscountPct = ""
            LineDiscountAmount = ""
            WorkTypeCode = ""
            DimensionSetIDInvLine = ""


        End Sub

        ''' <summary>
        ''' No property carries an XML attribute, so each one maps to a child element of the same
        ''' name. Getter and setter pass straight through to the private backing field with no
        ''' checks, so any string, including Nothing, is accepted.
        ''' </summary>
        Public Property DocumentType() As String
            Get
                Return _DocumentType
            End Get
            Set(ByVal value As String)
                _DocumentType = value
            End Set
        End Property

        Private _DocumentType As String

        Public Property SellToCustomerNumber() As String
            Get
                Return _SellToCustomerNumber
            End Get
            Set(ByVal value As String)
                _SellToCustomerNumber = value
            End Set
        End Property

        Private _SellToCustomerNumber As String

        Public Property DocumentNo() As String
            Get
                Return _DocumentNo
            End Get
            Set(ByVal value As String)
                _DocumentNo = value
            End Set
        End Property

        Private _DocumentNo As String

        ''' <summary>
        ''' LineNo is text, so sorting or comparing lines by it is a string comparison: "10000"
        ''' comes before "2000" unless the caller converts both to numbers first.
        ''' </summary>
        Public Property LineNo() As String
            Get
                Return _LineNo
            End Get
            Set(ByVal value As String)
                _LineNo = value
            End Set
        End Property

        Private _LineNo As String

        Public Property Type() As String
            Get
                Return _Type
            End Get
            Set(ByVal value As String)
                _Type = value
            End Set
        End Property

        Private _Type As String

        Public Property Number() As String
            Get
                Return _Number
            End Get
            Set(ByVal value As String)
                _Number = value
            End Set
        End Property

        Private _Number As String

        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Private _Description As String

        Public Property Description2() As String
            Get
                Return _Description2
            End Get
            Set(ByVal value As String)
                _Description2 = value
            End Set
        End Property

        Private _Description2 As String

        Public Property UnitOfMeasure() As String
            Get
                Return _UnitOfMeasure
            End Get
            Set(ByVal value As String)
                _UnitOfMeasure = value
            End Set
        End Property

        Private _UnitOfMeasure As String

        ''' <summary>
        ''' Quantity and the price, cost, VAT and amount fields that follow hold numbers as the raw
        ''' XML text. Nothing checks that they parse, so a "" left by the constructor or a malformed
        ''' value reaches whichever caller converts it.
        ''' </summary>
        Public Property Quantity() As String
            Get
                Return _Quantity
            End Get
            Set(ByVal value As String)
                _Quantity = value
            End Set
        End Property

        Private _Quantity As String

        Public Property UnitPriceExVat() As String
            Get
                Return _UnitPriceExVat
            End Get
            Set(ByVal value As String)
                _UnitPriceExVat = value
            End Set
        End Property

        Private _UnitPriceExVat As String

        Public Property UnitCostLCY() As String
            Get
                Return _UnitCostLCY
            End Get
            Set(ByVal value As String)
                _UnitCostLCY = value
            End Set
        End Property

        Private _UnitCostLCY As String

        Public Property VATPct() As String
            Get
                Return _VATPct
            End Get
            Set(ByVal value As String)
                _VATPct = value
            End Set
        End Property

        Private _VATPct As String

        ''' <summary>
        ''' Amount and AmountInclVAT are stored independently. This class does not derive one from
        ''' the other or from VATPct, so they agree only if the XML or the caller makes them agree.
        ''' </summary>
        Public Property Amount() As String
            Get
                Return _Amount
            End Get
            Set(ByVal value As String)
                _Amount = value
            End Set
        End Property

        Private _Amount As String

        Public Property AmountInclVAT() As String
            Get
                Return _AmountInclVAT
            End Get
            Set(ByVal value As String)
                _AmountInclVAT = value
            End Set
        End Property

        Private _AmountInclVAT As String

        Public Property OutstandingAmount() As String
            Get
                Return _OutstandingAmount
            End Get
            Set(ByVal value As String)
                _OutstandingAmount = value
            End Set
        End Property

        Private _OutstandingAmount As String

        Public Property DepartmentCode() As String
            Get
                Return _DepartmentCode
            End Get
            Set(ByVal value As String)
                _DepartmentCode = value
            End Set
        End Property

        Private _DepartmentCode As String

        Public Property FunctionCode() As String
            Get
                Return _FunctionCode
            End Get
            Set(ByVal value As String)
                _FunctionCode = value
            End Set
        End Property

        Private _FunctionCode As String

        Public Property ProjectNumber() As String
            Get
                Return _ProjectNumber
            End Get
            Set(ByVal value As String)
                _ProjectNumber = value
            End Set
        End Property

        Private _ProjectNumber As String

        Public Property CurrencyCode_() As String
            Get
                Return _CurrencyCode_
            End Get
            Set(ByVal value As String)
                _CurrencyCode_ = value
            End Set
        End Property

        Private _CurrencyCode_ As String

        Public Property ProjectTaskNo() As String
            Get
                Return _ProjectTaskNo
            End Get
            Set(ByVal value As String)
                _ProjectTaskNo = value
            End Set
        End Property

        Private _ProjectTaskNo As String

        Public Property UnitOfMeasureCode() As String
            Get
                Return _UnitOfMeasureCode
            End Get
            Set(ByVal value As String)
                _UnitOfMeasureCode = value
            End Set
        End Property

        Private _UnitOfMeasureCode As String

        ''' <summary>
        ''' ShipmentDate and PeriodicStartingDate are dates kept as text in whatever format the XML
        ''' carries. No format is enforced, and an absent element leaves the "" set by the
        ''' constructor.
        ''' </summary>
        Public Property ShipmentDate() As String
            Get
                Return _ShipmentDate
            End Get
            Set(ByVal value As String)
                _ShipmentDate = value
            End Set
        End Property

        Private _ShipmentDate As String

        Public Property VATCode() As String
            Get
                Return _VATCode
            End Get
            Set(ByVal value As String)
                _VATCode = value
            End Set
        End Property

        Private _VATCode As String

        Public Property PeriodicTemplateCode() As String
            Get
                Return _PeriodicTemplateCode
            End Get
            Set(ByVal value As String)
                _PeriodicTemplateCode = value
            End Set
        End Property

        Private _PeriodicTemplateCode As String

        Public Property PeriodicStartingDate() As String
            Get
                Return _PeriodicStartingDate
            End Get
            Set(ByVal value As String)
                _PeriodicStartingDate = value
            End Set
        End Property

        Private _PeriodicStartingDate As String

        Public Property ExpenseCode() As String
            Get
                Return _ExpenseCode
            End Get
            Set(ByVal value As String)
                _ExpenseCode = value
            End Set
        End Property

        Private _ExpenseCode As String

        ''' <summary>
        ''' LineDiscountPct and LineDiscountAmount are independent strings as well; nothing here
        ''' recalculates one from the other or from Amount.
        ''' </summary>
        Public Property LineDiscountPct() As String
            Get
                Return _LineDiscountPct
            End Get
            Set(ByVal value As String)
                _LineDiscountPct = value
            End Set
        End Property

        Private _LineDiscountPct As String

        Public Property LineDiscountAmount() As String
            Get
                Return _LineDiscountAmount
            End Get
            Set(ByVal value As String)
                _LineDiscountAmount = value
            End Set
        End Property

        Private _LineDiscountAmount As String

        Public Property WorkTypeCode() As String
            Get
                Return _WorkTypeCode
            End Get
            Set(ByVal value As String)
                _WorkTypeCode = value
            End Set
        End Property

        Private _WorkTypeCode As String

        ''' <summary>
        ''' Like the other properties, this one gets "" in the constructor. A property added later
        ''' also needs a default there, or it stays Nothing and is left out of serialized output.
        ''' </summary>
        Public Property DimensionSetIDInvLine() As String
            Get
                Return _DimensionSetIDInvLine
            End Get
            Set(ByVal value As String)
                _DimensionSetIDInvLine = value
            End Set
        End Property

        Private _DimensionSetIDInvLine As String
    End Class

End Namespace
