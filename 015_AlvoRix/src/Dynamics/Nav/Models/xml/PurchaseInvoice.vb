' Holds a purchase invoice header and its lines as plain properties for System.Xml.Serialization,
' which maps each public property to a child element of exactly the same name.
' PurchaseInvoicePurchaseHeader carries the header values plus an array of
' PurchaseInvoicePurchaseHeaderPurchaseLine, written as repeated PurchaseLine elements directly
' inside the header. Every value except the line's Additionally flag is a String, so dates,
' amounts, quantities and flags pass through unparsed, and any conversion or check falls to the
' calling code. Getters and setters only read and store their own field, so no property depends on
' another and no order of calls is needed.
Namespace Dynamics.Nav.Models.xml

    ''' <summary>
    ''' AnonymousType:=True makes this class describe the inline content of an element rather than a
    ''' named schema type, so when it is used as a property type only the property and element names
    ''' appear in the XML. Renaming the class leaves that XML shape alone, while renaming any
    ''' property changes which element it reads and writes.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class PurchaseInvoicePurchaseHeader

        ''' <summary>
        ''' Each private field backs the property of the same name and is reached only through it; a
        ''' String field stays Nothing until its element is read or its setter runs, and the
        ''' serializer leaves it Nothing when the element is absent.
        ''' </summary>
        Private _DokumentType As String

        Private _No As String

        Private _BuyFromVendorNo As String

        Private _BuyFromVendorName As String

        Private _BuyFromVendorName2 As String

        Private _BuyFromVendorAddress As String

        Private _BuyFromVendorAddress2 As String

        Private _BuyFromVendorCity As String

        Private _BuyFromVendorContact As String

        Private _BuyFromVendorPostCode As String

        Private _BuyFromVendorCountryCode As String

        Private _YourReference As String

        Private _OrderDate As String

        Private _PostingDate As String

        Private _PostingDescription As String

        Private _PaymentTermsCode As String

        Private _DueDate As String

        Private _ShortcutDimension1Code As String

        Private _ShortcutDimension2Code As String

        Private _CurrencyCode As String

        Private _CurrencyFactor As String

        Private _PurchaserCode As String

        Private _Comment As String

        Private _REKYLNO As String

        Private _OCRNO As String

        Private _OnHold As String

        Private _TotalAmount As String

        Private _TotalAmountInclVAT As String

        Private _PostingNo As String

        Private _VendorInvoiceNo As String

        Private _VendorCrMemoNo As String

        Private _VATRegistrationNo As String

        Private _DocumentDate As String

        Private _Status As String

        Private _ProjectNo As String

        Private _KID As String

        Private _URL As String

        Private _Maculate As String

        Private _PurchaseLine() As PurchaseInvoicePurchaseHeaderPurchaseLine

        ''' <summary>
        ''' The element name is DokumentType, spelled as the property is; the line class uses
        ''' DocumentType, so the two levels expect different names and a document must match each
        ''' one exactly, since XML names are case and spelling sensitive.
        ''' </summary>
        Public Property DokumentType() As String
            Get
                Return Me._DokumentType
            End Get
            Set(ByVal value As String)
                Me._DokumentType = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing here copies this value into the lines' DocumentNo, so if the header and its
        ''' lines must agree, the code that builds or reads the object has to keep them in step.
        ''' </summary>
        Public Property No() As String
            Get
                Return Me._No
            End Get
            Set(ByVal value As String)
                Me._No = value
            End Set
        End Property

        ''' <summary>
        ''' The header uses BuyFromVendorNo while the line class uses BuyFromVendorNumber, so the
        ''' same kind of value sits under two different element names depending on level.
        ''' </summary>
        Public Property BuyFromVendorNo() As String
            Get
                Return Me._BuyFromVendorNo
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorNo = value
            End Set
        End Property

        Public Property BuyFromVendorName() As String
            Get
                Return Me._BuyFromVendorName
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorName = value
            End Set
        End Property

        Public Property BuyFromVendorName2() As String
            Get
                Return Me._BuyFromVendorName2
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorName2 = value
            End Set
        End Property

        Public Property BuyFromVendorAddress() As String
            Get
                Return Me._BuyFromVendorAddress
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorAddress = value
            End Set
        End Property

        Public Property BuyFromVendorAddress2() As String
            Get
                Return Me._BuyFromVendorAddress2
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorAddress2 = value
            End Set
        End Property

        Public Property BuyFromVendorCity() As String
            Get
                Return Me._BuyFromVendorCity
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorCity = value
            End Set
        End Property

        Public Property BuyFromVendorContact() As String
            Get
                Return Me._BuyFromVendorContact
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorContact = value
            End Set
        End Property

        Public Property BuyFromVendorPostCode() As String
            Get
                Return Me._BuyFromVendorPostCode
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorPostCode = value
            End Set
        End Property

        Public Property BuyFromVendorCountryCode() As String
            Get
                Return Me._BuyFromVendorCountryCode
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorCountryCode = value
            End Set
        End Property

        Public Property YourReference() As String
            Get
                Return Me._YourReference
            End Get
            Set(ByVal value As String)
                Me._YourReference = value
            End Set
        End Property

        ''' <summary>
        ''' Dates are kept as text in whatever format the XML carries; comparing them as strings
        ''' orders them by characters, not by time, unless every value uses one fixed-width,
        ''' year-first layout.
        ''' </summary>
        Public Property OrderDate() As String
            Get
                Return Me._OrderDate
            End Get
            Set(ByVal value As String)
                Me._OrderDate = value
            End Set
        End Property

        Public Property PostingDate() As String
            Get
                Return Me._PostingDate
            End Get
            Set(ByVal value As String)
                Me._PostingDate = value
            End Set
        End Property

        Public Property PostingDescription() As String
            Get
                Return Me._PostingDescription
            End Get
            Set(ByVal value As String)
                Me._PostingDescription = value
            End Set
        End Property

        Public Property PaymentTermsCode() As String
            Get
                Return Me._PaymentTermsCode
            End Get
            Set(ByVal value As String)
                Me._PaymentTermsCode = value
            End Set
        End Property

        ''' <summary>
        ''' DueDate is not derived from PaymentTermsCode or DocumentDate; each is an independent
        ''' stored string, and changing one leaves the others as they were.
        ''' </summary>
        Public Property DueDate() As String
            Get
                Return Me._DueDate
            End Get
            Set(ByVal value As String)
                Me._DueDate = value
            End Set
        End Property

        Public Property ShortcutDimension1Code() As String
            Get
                Return Me._ShortcutDimension1Code
            End Get
            Set(ByVal value As String)
                Me._ShortcutDimension1Code = value
            End Set
        End Property

        Public Property ShortcutDimension2Code() As String
            Get
                Return Me._ShortcutDimension2Code
            End Get
            Set(ByVal value As String)
                Me._ShortcutDimension2Code = value
            End Set
        End Property

        Public Property CurrencyCode() As String
            Get
                Return Me._CurrencyCode
            End Get
            Set(ByVal value As String)
                Me._CurrencyCode = value
            End Set
        End Property

        ''' <summary>
        ''' Because the factor stays text, its decimal separator is whatever the source wrote;
        ''' parsing "1,5" with Decimal.Parse under the invariant culture treats the comma as a group
        ''' separator and yields 15, not 1.5.
        ''' </summary>
        Public Property CurrencyFactor() As String
            Get
                Return Me._CurrencyFactor
            End Get
            Set(ByVal value As String)
                Me._CurrencyFactor = value
            End Set
        End Property

        Public Property PurchaserCode() As String
            Get
                Return Me._PurchaserCode
            End Get
            Set(ByVal value As String)
                Me._PurchaserCode = value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return Me._Comment
            End Get
            Set(ByVal value As String)
                Me._Comment = value
            End Set
        End Property

        ''' <summary>
        ''' The element is matched as REKYLNO in exactly this casing; the value is stored and
        ''' returned as text with no format check.
        ''' </summary>
        Public Property REKYLNO() As String
            Get
                Return Me._REKYLNO
            End Get
            Set(ByVal value As String)
                Me._REKYLNO = value
            End Set
        End Property

        Public Property OCRNO() As String
            Get
                Return Me._OCRNO
            End Get
            Set(ByVal value As String)
                Me._OCRNO = value
            End Set
        End Property

        ''' <summary>
        ''' OnHold is a String, not a Boolean, so any text is accepted, including empty; callers
        ''' decide what counts as set, unlike the line's Additionally flag, which the serializer
        ''' converts and checks.
        ''' </summary>
        Public Property OnHold() As String
            Get
                Return Me._OnHold
            End Get
            Set(ByVal value As String)
                Me._OnHold = value
            End Set
        End Property

        ''' <summary>
        ''' The total is stored, not summed from the lines: with TotalAmount "100" and two lines
        ''' whose Amount is "60" and "30", the getter still returns "100" and nothing reports the
        ''' mismatch.
        ''' </summary>
        Public Property TotalAmount() As String
            Get
                Return Me._TotalAmount
            End Get
            Set(ByVal value As String)
                Me._TotalAmount = value
            End Set
        End Property

        ''' <summary>
        ''' TotalAmountInclVAT is likewise independent of TotalAmount and of the lines'
        ''' AmountInclVAT; keeping them consistent is up to whoever fills the object.
        ''' </summary>
        Public Property TotalAmountInclVAT() As String
            Get
                Return Me._TotalAmountInclVAT
            End Get
            Set(ByVal value As String)
                Me._TotalAmountInclVAT = value
            End Set
        End Property

        Public Property PostingNo() As String
            Get
                Return Me._PostingNo
            End Get
            Set(ByVal value As String)
                Me._PostingNo = value
            End Set
        End Property

        Public Property VendorInvoiceNo() As String
            Get
                Return Me._VendorInvoiceNo
            End Get
            Set(ByVal value As String)
                Me._VendorInvoiceNo = value
            End Set
        End Property

        Public Property VendorCrMemoNo() As String
            Get
                Return Me._VendorCrMemoNo
            End Get
            Set(ByVal value As String)
                Me._VendorCrMemoNo = value
            End Set
        End Property

        Public Property VATRegistrationNo() As String
            Get
                Return Me._VATRegistrationNo
            End Get
            Set(ByVal value As String)
                Me._VATRegistrationNo = value
            End Set
        End Property

        Public Property DocumentDate() As String
            Get
                Return Me._DocumentDate
            End Get
            Set(ByVal value As String)
                Me._DocumentDate = value
            End Set
        End Property

        ''' <summary>
        ''' Status is free text; no set of allowed values is enforced here.
        ''' </summary>
        Public Property Status() As String
            Get
                Return Me._Status
            End Get
            Set(ByVal value As String)
                Me._Status = value
            End Set
        End Property

        Public Property ProjectNo() As String
            Get
                Return Me._ProjectNo
            End Get
            Set(ByVal value As String)
                Me._ProjectNo = value
            End Set
        End Property

        ''' <summary>
        ''' Stored and returned as text under the element name KID; leading zeros or spaces survive
        ''' because nothing converts the value to a number.
        ''' </summary>
        Public Property KID() As String
            Get
                Return Me._KID
            End Get
            Set(ByVal value As String)
                Me._KID = value
            End Set
        End Property

        ''' <summary>
        ''' The value is held as a plain String and is never parsed into a Uri, so a malformed
        ''' address is accepted and passed on as is.
        ''' </summary>
        Public Property URL() As String
            Get
                Return Me._URL
            End Get
            Set(ByVal value As String)
                Me._URL = value
            End Set
        End Property

        Public Property Maculate() As String
            Get
                Return Me._Maculate
            End Get
            Set(ByVal value As String)
                Me._Maculate = value
            End Set
        End Property

        ''' <summary>
        ''' XmlElementAttribute on an array makes the serializer write each line as its own
        ''' PurchaseLine element directly inside the header; without it the lines would be wrapped
        ''' in one PurchaseLine container holding child elements named after the line class, and
        ''' existing documents would no longer match.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PurchaseLine")>
        Public Property PurchaseLine() As PurchaseInvoicePurchaseHeaderPurchaseLine()
            Get
                Return Me._PurchaseLine
            End Get
            Set(ByVal value As PurchaseInvoicePurchaseHeaderPurchaseLine())
                Me._PurchaseLine = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Same anonymous-type mapping as the header: the class name stays out of the XML, and each
    ''' property name is the element name.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class PurchaseInvoicePurchaseHeaderPurchaseLine

        Private _DocumentType As String

        Private _BuyFromVendorNumber As String

        Private _DocumentNo As String

        Private _LineNo As String

        Private _Type As String

        Private _Number As String

        Private _Description As String

        Private _Description2 As String

        Private _UnitOfMeasure As String

        Private _Quantity As String

        Private _DirectUnitCostExVAT As String

        Private _UnitCost As String

        Private _VATPct As String

        Private _Amount As String

        Private _AmountInclVAT As String

        Private _UnitPrice As String

        Private _OutstandingAmount As String

        Private _DepartmentCode As String

        Private _FunctionCode As String

        Private _ProjectNumber As String

        Private _CurrencyCode_ As String

        Private _ProjectTaskNo As String

        Private _UnitOfMeasureCode As String

        Private _OrderDate_ As String

        Private _VATCode As String

        Private _PeriodicTemplateCode As String

        Private _PeriodicStartingDate As String

        Private _ExpenseCode As String

        Private _VehicleDimension As String

        Private _ChargeAble As String

        Private _PeriodicInterimAccount As String

        ''' <summary>
        ''' The only value-typed field, so unlike the strings it never holds Nothing and starts as
        ''' False.
        ''' </summary>
        Private _Additionally As Boolean

        Public Property DocumentType() As String
            Get
                Return Me._DocumentType
            End Get
            Set(ByVal value As String)
                Me._DocumentType = value
            End Set
        End Property

        Public Property BuyFromVendorNumber() As String
            Get
                Return Me._BuyFromVendorNumber
            End Get
            Set(ByVal value As String)
                Me._BuyFromVendorNumber = value
            End Set
        End Property

        Public Property DocumentNo() As String
            Get
                Return Me._DocumentNo
            End Get
            Set(ByVal value As String)
                Me._DocumentNo = value
            End Set
        End Property

        ''' <summary>
        ''' LineNo is a String, so sorting lines by it compares characters: "10000" sorts before
        ''' "2000" because '1' comes before '2', so convert to a number first if numeric order
        ''' matters.
        ''' </summary>
        Public Property LineNo() As String
            Get
                Return Me._LineNo
            End Get
            Set(ByVal value As String)
                Me._LineNo = value
            End Set
        End Property

        Public Property Type() As String
            Get
                Return Me._Type
            End Get
            Set(ByVal value As String)
                Me._Type = value
            End Set
        End Property

        Public Property Number() As String
            Get
                Return Me._Number
            End Get
            Set(ByVal value As String)
                Me._Number = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me._Description
            End Get
            Set(ByVal value As String)
                Me._Description = value
            End Set
        End Property

        Public Property Description2() As String
            Get
                Return Me._Description2
            End Get
            Set(ByVal value As String)
                Me._Description2 = value
            End Set
        End Property

        Public Property UnitOfMeasure() As String
            Get
                Return Me._UnitOfMeasure
            End Get
            Set(ByVal value As String)
                Me._UnitOfMeasure = value
            End Set
        End Property

        ''' <summary>
        ''' Quantity, unit cost and amount are separate strings: a line with Quantity "2" and
        ''' DirectUnitCostExVAT "50" keeps an Amount of "90" if that is what was stored, since
        ''' nothing multiplies them.
        ''' </summary>
        Public Property Quantity() As String
            Get
                Return Me._Quantity
            End Get
            Set(ByVal value As String)
                Me._Quantity = value
            End Set
        End Property

        Public Property DirectUnitCostExVAT() As String
            Get
                Return Me._DirectUnitCostExVAT
            End Get
            Set(ByVal value As String)
                Me._DirectUnitCostExVAT = value
            End Set
        End Property

        Public Property UnitCost() As String
            Get
                Return Me._UnitCost
            End Get
            Set(ByVal value As String)
                Me._UnitCost = value
            End Set
        End Property

        ''' <summary>
        ''' AmountInclVAT is not computed from Amount and VATPct; each is read and written as its
        ''' own text.
        ''' </summary>
        Public Property VATPct() As String
            Get
                Return Me._VATPct
            End Get
            Set(ByVal value As String)
                Me._VATPct = value
            End Set
        End Property

        Public Property Amount() As String
            Get
                Return Me._Amount
            End Get
            Set(ByVal value As String)
                Me._Amount = value
            End Set
        End Property

        Public Property AmountInclVAT() As String
            Get
                Return Me._AmountInclVAT
            End Get
            Set(ByVal value As String)
                Me._AmountInclVAT = value
            End Set
        End Property

        Public Property UnitPrice() As String
            Get
                Return Me._UnitPrice
            End Get
            Set(ByVal value As String)
                Me._UnitPrice = value
            End Set
        End Property

        ''' <summary>
        ''' OutstandingAmount is stored as given and is not reduced or recalculated from Amount or
        ''' AmountInclVAT.
        ''' </summary>
        Public Property OutstandingAmount() As String
            Get
                Return Me._OutstandingAmount
            End Get
            Set(ByVal value As String)
                Me._OutstandingAmount = value
            End Set
        End Property

        Public Property DepartmentCode() As String
            Get
                Return Me._DepartmentCode
            End Get
            Set(ByVal value As String)
                Me._DepartmentCode = value
            End Set
        End Property

        Public Property FunctionCode() As String
            Get
                Return Me._FunctionCode
            End Get
            Set(ByVal value As String)
                Me._FunctionCode = value
            End Set
        End Property

        Public Property ProjectNumber() As String
            Get
                Return Me._ProjectNumber
            End Get
            Set(ByVal value As String)
                Me._ProjectNumber = value
            End Set
        End Property

        ''' <summary>
        ''' The trailing underscore is part of the element name, so this maps to CurrencyCode_;
        ''' removing it would make the property read and write a CurrencyCode element instead.
        ''' </summary>
        Public Property CurrencyCode_() As String
            Get
                Return Me._CurrencyCode_
            End Get
            Set(ByVal value As String)
                Me._CurrencyCode_ = value
            End Set
        End Property

        Public Property ProjectTaskNo() As String
            Get
                Return Me._ProjectTaskNo
            End Get
            Set(ByVal value As String)
                Me._ProjectTaskNo = value
            End Set
        End Property

        Public Property UnitOfMeasureCode() As String
            Get
                Return Me._UnitOfMeasureCode
            End Get
            Set(ByVal value As String)
                Me._UnitOfMeasureCode = value
            End Set
        End Property

        ''' <summary>
        ''' As with CurrencyCode_, the underscore belongs to the element name OrderDate_, which
        ''' differs from the header's OrderDate element.
        ''' </summary>
        Public Property OrderDate_() As String
            Get
                Return Me._OrderDate_
            End Get
            Set(ByVal value As String)
                Me._OrderDate_ = value
            End Set
        End Property

        Public Property VATCode() As String
            Get
                Return Me._VATCode
            End Get
            Set(ByVal value As String)
                Me._VATCode = value
            End Set
        End Property

        ''' <summary>
        ''' The periodic template, starting date and interim account are three independent strings;
        ''' nothing here requires one when another is set.
        ''' </summary>
        Public Property PeriodicTemplateCode() As String
            Get
                Return Me._PeriodicTemplateCode
            End Get
            Set(ByVal value As String)
                Me._PeriodicTemplateCode = value
            End Set
        End Property

        Public Property PeriodicStartingDate() As String
            Get
                Return Me._PeriodicStartingDate
            End Get
            Set(ByVal value As String)
                Me._PeriodicStartingDate = value
            End Set
        End Property

        Public Property ExpenseCode() As String
            Get
                Return Me._ExpenseCode
            End Get
            Set(ByVal value As String)
                Me._ExpenseCode = value
            End Set
        End Property

        Public Property VehicleDimension() As String
            Get
                Return Me._VehicleDimension
            End Get
            Set(ByVal value As String)
                Me._VehicleDimension = value
            End Set
        End Property

        ''' <summary>
        ''' The element name is ChargeAble with this exact casing; the value is free text, not a
        ''' flag the serializer checks.
        ''' </summary>
        Public Property ChargeAble() As String
            Get
                Return Me._ChargeAble
            End Get
            Set(ByVal value As String)
                Me._ChargeAble = value
            End Set
        End Property

        Public Property PeriodicInterimAccount() As String
            Get
                Return Me._PeriodicInterimAccount
            End Get
            Set(ByVal value As String)
                Me._PeriodicInterimAccount = value
            End Set
        End Property

        ''' <summary>
        ''' Being a Boolean with no matching Specified property, this element is always written, and
        ''' an absent element reads back as False, the same as an explicit false; text other than
        ''' true, false, 1 or 0 makes Deserialize throw an InvalidOperationException.
        ''' </summary>
        Public Property Additionally() As Boolean
            Get
                Return Me._Additionally
            End Get
            Set(ByVal value As Boolean)
                Me._Additionally = value
            End Set
        End Property

    End Class

End Namespace
