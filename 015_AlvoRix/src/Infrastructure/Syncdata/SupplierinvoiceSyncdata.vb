' Maps a supplier invoice to and from XML through XmlSerializer. SupplierinvoiceSyncdata is the
' root element, and each public property becomes one child element. Its row property holds the
' invoice lines as SupplierinvoiceSyncdataRow objects. Every scalar value on both classes is held
' as String, including those whose names suggest integers, decimals or times, so the serializer
' copies element text without parsing or range checks. Any numeric or date conversion happens in
' the code that reads these objects, since the classes hold no logic or shared state.
Imports System.Xml.Serialization

Namespace Infrastructure.Syncdata

''' <summary>
''' AnonymousType:=True keeps the type unnamed in a generated schema. The root attribute puts the
''' element in no XML namespace, and IsNullable:=False means a Nothing root is not written as an
''' xsi:nil element. No ElementName is given, so the root element is named after the class.
''' </summary>
<XmlTypeAttribute(AnonymousType:=True), XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
Public Class SupplierinvoiceSyncdata

    ''' <summary>
    ''' XmlSerializer ignores private backing fields and maps only the public properties below, each
    ''' to an element with exactly the property's name. Renaming a property therefore changes the
    ''' XML it reads and writes, and existing documents with the old name would no longer fill it.
    ''' </summary>
    Private _int_company As String

    Private _int_status As String

    Private _str_type_of_invoice As String

    Private _str_supplier_number As String

    Private _str_supplier_name As String

    Private _str_customer_number As String

    Private _str_invoice_number As String

    Private _str_organisation_number As String

    Private _str_invoice_date As String

    Private _str_due_date As String

    Private _str_profit_centre As String

    Private _str_project As String

    ''' <summary>
    ''' Like every int_ and dec_ member here, this is a String. Text such as "1" passes through
    ''' untouched, and an empty element deserializes to an empty string instead of making
    ''' Deserialize throw as it would for an Integer.
    ''' </summary>
    Private _int_constructionvat As String

    ''' <summary>
    ''' No code in this class relates dec_total, dec_cargo_fee and dec_vat_amount to one another or
    ''' to the row amounts. Each is stored exactly as received.
    ''' </summary>
    Private _dec_total As String

    Private _dec_cargo_fee As String

    Private _dec_vat_amount As String

    Private _str_currency_code As String

    ''' <summary>
    ''' Because the rate is text, its decimal separator stays as it appeared in the XML. A caller
    ''' that parses it must choose a culture: "10.5" parsed under a culture whose decimal separator
    ''' is a comma does not yield 10.5.
    ''' </summary>
    Private _dec_currency_rate As String

    Private _str_credit_number As String

    Private _int_ignore_check_invnr As String

    Private _int_project0 As String

    Private _int_project1 As String

    Private _int_project2 As String

    Private _int_linetemplate As String

    Private _int_automatic_suggestions As String

    Private _str_hash As String

    ''' <summary>
    ''' As a plain String element, any markup inside this value is escaped when written. It
    ''' therefore travels as text content, never as nested child elements.
    ''' </summary>
    Private _document As String

    Private _str_attester As String

    ''' <summary>
    ''' Invoice lines are kept as an array that stays Nothing until something assigns it, so code
    ''' iterating the rows of a newly constructed object has to guard against Nothing first.
    ''' </summary>
    Private _row() As SupplierinvoiceSyncdataRow

    Public Property int_company() As String
        Get
            Return Me._int_company
        End Get
        Set
            Me._int_company = value
        End Set
    End Property

    Public Property int_status() As String
        Get
            Return Me._int_status
        End Get
        Set
            Me._int_status = value
        End Set
    End Property

    Public Property str_type_of_invoice() As String
        Get
            Return Me._str_type_of_invoice
        End Get
        Set
            Me._str_type_of_invoice = value
        End Set
    End Property

    Public Property str_supplier_number() As String
        Get
            Return Me._str_supplier_number
        End Get
        Set
            Me._str_supplier_number = value
        End Set
    End Property

    Public Property str_supplier_name() As String
        Get
            Return Me._str_supplier_name
        End Get
        Set
            Me._str_supplier_name = value
        End Set
    End Property

    Public Property str_customer_number() As String
        Get
            Return Me._str_customer_number
        End Get
        Set
            Me._str_customer_number = value
        End Set
    End Property

    Public Property str_invoice_number() As String
        Get
            Return Me._str_invoice_number
        End Get
        Set
            Me._str_invoice_number = value
        End Set
    End Property

    Public Property str_organisation_number() As String
        Get
            Return Me._str_organisation_number
        End Get
        Set
            Me._str_organisation_number = value
        End Set
    End Property

    Public Property str_invoice_date() As String
        Get
            Return Me._str_invoice_date
        End Get
        Set
            Me._str_invoice_date = value
        End Set
    End Property

    Public Property str_due_date() As String
        Get
            Return Me._str_due_date
        End Get
        Set
            Me._str_due_date = value
        End Set
    End Property

    Public Property str_profit_centre() As String
        Get
            Return Me._str_profit_centre
        End Get
        Set
            Me._str_profit_centre = value
        End Set
    End Property

    Public Property str_project() As String
        Get
            Return Me._str_project
        End Get
        Set
            Me._str_project = value
        End Set
    End Property

    Public Property int_constructionvat() As String
        Get
            Return Me._int_constructionvat
        End Get
        Set
            Me._int_constructionvat = value
        End Set
    End Property

    Public Property dec_total() As String
        Get
            Return Me._dec_total
        End Get
        Set
            Me._dec_total = value
        End Set
    End Property

    Public Property dec_cargo_fee() As String
        Get
            Return Me._dec_cargo_fee
        End Get
        Set
            Me._dec_cargo_fee = value
        End Set
    End Property

    Public Property dec_vat_amount() As String
        Get
            Return Me._dec_vat_amount
        End Get
        Set
            Me._dec_vat_amount = value
        End Set
    End Property

    Public Property str_currency_code() As String
        Get
            Return Me._str_currency_code
        End Get
        Set
            Me._str_currency_code = value
        End Set
    End Property

    Public Property dec_currency_rate() As String
        Get
            Return Me._dec_currency_rate
        End Get
        Set
            Me._dec_currency_rate = value
        End Set
    End Property

    Public Property str_credit_number() As String
        Get
            Return Me._str_credit_number
        End Get
        Set
            Me._str_credit_number = value
        End Set
    End Property

    Public Property int_ignore_check_invnr() As String
        Get
            Return Me._int_ignore_check_invnr
        End Get
        Set
            Me._int_ignore_check_invnr = value
        End Set
    End Property

    Public Property int_project0() As String
        Get
            Return Me._int_project0
        End Get
        Set
            Me._int_project0 = value
        End Set
    End Property

    Public Property int_project1() As String
        Get
            Return Me._int_project1
        End Get
        Set
            Me._int_project1 = value
        End Set
    End Property

    Public Property int_project2() As String
        Get
            Return Me._int_project2
        End Get
        Set
            Me._int_project2 = value
        End Set
    End Property

    Public Property int_linetemplate() As String
        Get
            Return Me._int_linetemplate
        End Get
        Set
            Me._int_linetemplate = value
        End Set
    End Property

    Public Property int_automatic_suggestions() As String
        Get
            Return Me._int_automatic_suggestions
        End Get
        Set
            Me._int_automatic_suggestions = value
        End Set
    End Property

    Public Property str_hash() As String
        Get
            Return Me._str_hash
        End Get
        Set
            Me._str_hash = value
        End Set
    End Property

    Public Property document() As String
        Get
            Return Me._document
        End Get
        Set
            Me._document = value
        End Set
    End Property

    Public Property str_attester() As String
        Get
            Return Me._str_attester
        End Get
        Set
            Me._str_attester = value
        End Set
    End Property

    ''' <summary>
    ''' The XmlElement attribute flattens the array, so each line is written as a sibling
    ''' &lt;row&gt; element directly inside the root with no wrapper. Without it, the serializer
    ''' would write a &lt;row&gt; container holding &lt;SupplierinvoiceSyncdataRow&gt; children, and
    ''' documents in the flat form would no longer bind.
    ''' </summary>
    <XmlElementAttribute("row")> _
    Public Property row() As SupplierinvoiceSyncdataRow()
        Get
            Return Me._row
        End Get
        Set
            Me._row = value
        End Set
    End Property
End Class


''' <summary>
''' Represents one invoice line, serialized only as a &lt;row&gt; child of SupplierinvoiceSyncdata
''' because it has no root attribute of its own. It carries its own str_profit_centre and
''' str_project next to the header's. Nothing here copies, defaults or merges one from the other.
''' </summary>
<XmlTypeAttribute(AnonymousType:=True)> _
Public Class SupplierinvoiceSyncdataRow

    ''' <summary>
    ''' The same string-only rule as the header applies. Each property below maps to one child
    ''' element of &lt;row&gt; named exactly as the property, and a missing element leaves the
    ''' property Nothing.
    ''' </summary>
    Private _str_account_number As String

    Private _str_account_text As String

    Private _str_profit_centre As String

    Private _str_project As String

    Private _int_workorder As String

    Private _int_preinvoice As String

    ''' <summary>
    ''' Quantity and amount are both kept as unparsed text, so no line total or other arithmetic
    ''' happens in this class.
    ''' </summary>
    Private _dec_quantity As String

    Private _dec_amount As String

    Private _int_insertspcs As String

    Private _int_locked As String

    ''' <summary>
    ''' Unlike TimereportSyncData.time_date, this has no DataType and is a String. The serializer
    ''' enforces no date format, and whatever text the XML holds is kept.
    ''' </summary>
    Private _time_accrual_start_date As String

    ''' <summary>
    ''' The month count is text as well, so a value such as "12" must be converted by the reader
    ''' before any period arithmetic.
    ''' </summary>
    Private _int_accrual_months As String

    Private _str_accrual_counter_account As String

    Private _str_accrual_verification_series As String

    Private _int_exclude As String

    Private _dec_chargepercent As String

    ''' <summary>
    ''' The line-level int_debitmethod and int_project_debitmethod are independent strings. No
    ''' member of this class chooses between them or fills one from the other.
    ''' </summary>
    Private _int_debitmethod As String

    Private _int_project_debitmethod As String

    Public Property str_account_number() As String
        Get
            Return Me._str_account_number
        End Get
        Set
            Me._str_account_number = value
        End Set
    End Property

    Public Property str_account_text() As String
        Get
            Return Me._str_account_text
        End Get
        Set
            Me._str_account_text = value
        End Set
    End Property

    Public Property str_profit_centre() As String
        Get
            Return Me._str_profit_centre
        End Get
        Set
            Me._str_profit_centre = value
        End Set
    End Property

    Public Property str_project() As String
        Get
            Return Me._str_project
        End Get
        Set
            Me._str_project = value
        End Set
    End Property

    Public Property int_workorder() As String
        Get
            Return Me._int_workorder
        End Get
        Set
            Me._int_workorder = value
        End Set
    End Property

    Public Property int_preinvoice() As String
        Get
            Return Me._int_preinvoice
        End Get
        Set
            Me._int_preinvoice = value
        End Set
    End Property

    Public Property dec_quantity() As String
        Get
            Return Me._dec_quantity
        End Get
        Set
            Me._dec_quantity = value
        End Set
    End Property

    Public Property dec_amount() As String
        Get
            Return Me._dec_amount
        End Get
        Set
            Me._dec_amount = value
        End Set
    End Property

    Public Property int_insertspcs() As String
        Get
            Return Me._int_insertspcs
        End Get
        Set
            Me._int_insertspcs = value
        End Set
    End Property

    Public Property int_locked() As String
        Get
            Return Me._int_locked
        End Get
        Set
            Me._int_locked = value
        End Set
    End Property

    Public Property time_accrual_start_date() As String
        Get
            Return Me._time_accrual_start_date
        End Get
        Set
            Me._time_accrual_start_date = value
        End Set
    End Property

    Public Property int_accrual_months() As String
        Get
            Return Me._int_accrual_months
        End Get
        Set
            Me._int_accrual_months = value
        End Set
    End Property

    Public Property str_accrual_counter_account() As String
        Get
            Return Me._str_accrual_counter_account
        End Get
        Set
            Me._str_accrual_counter_account = value
        End Set
    End Property

    Public Property str_accrual_verification_series() As String
        Get
            Return Me._str_accrual_verification_series
        End Get
        Set
            Me._str_accrual_verification_series = value
        End Set
    End Property

    Public Property int_exclude() As String
        Get
            Return Me._int_exclude
        End Get
        Set
            Me._int_exclude = value
        End Set
    End Property

    Public Property dec_chargepercent() As String
        Get
            Return Me._dec_chargepercent
        End Get
        Set
            Me._dec_chargepercent = value
        End Set
    End Property

    Public Property int_debitmethod() As String
        Get
            Return Me._int_debitmethod
        End Get
        Set
            Me._int_debitmethod = value
        End Set
    End Property

    Public Property int_project_debitmethod() As String
        Get
            Return Me._int_project_debitmethod
        End Get
        Set
            Me._int_project_debitmethod = value
        End Set
    End Property

End Class

End Namespace
