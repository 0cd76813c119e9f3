' Holds one project record as a flat set of text values that XmlSerializer maps to and from XML.
' Each private field backs exactly one public read-write property, and the serializer works
' through those properties, so each property becomes a child element named after it under a
' ProjectSyncData root element with no namespace. No member parses, converts or checks a value, so
' numeric, date and coordinate data stay exactly as the strings assigned or read. A property left
' as Nothing is skipped on writing, and it stays Nothing after reading a document that lacks its
' element.
Imports System.Xml.Serialization

Namespace Infrastructure.Syncdata
''' <remarks/>
<System.Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
Public Class ProjectSyncData

    ''' <summary>
    ''' The serializer never reads these private fields directly; it goes through the matching
    ''' public property. That means the property name, not the field name, decides the XML element
    ''' name. Every field starts as Nothing because the class declares no constructor and relies on
    ''' the implicit parameterless one, which the serializer needs to create instances.
    ''' </summary>
    Private _int_status_previous As String

    ''' <summary>
    ''' Kept as a String like every other field, so an identifier such as "0042" keeps its leading
    ''' zeros through a write and read; no numeric conversion happens anywhere in this class.
    ''' </summary>
    Private _id As String

    ''' <summary>
    ''' The three numbered project fields are independent slots. Nothing here links them, fills one
    ''' from another, or requires any of them to be set before the others.
    ''' </summary>
    Private _int_project0 As String

    Private _int_project1 As String

    Private _int_project2 As String

    Private _int_company As String

    Private _str_jobtype As String

    ''' <summary>
    ''' _int_custom1 is declared apart from _int_custom2 through _int_custom9. On reading, the
    ''' serializer matches each element by name, so each one fills its own property wherever it is
    ''' declared.
    ''' </summary>
    Private _int_custom1 As String

    Private _str_workingsite As String

    Private _str_assigner As String

    Private _str_comment As String

    Private _str_invoiceno As String

    ''' <summary>
    ''' _int_status and _int_status_previous are separate values. Assigning one never updates the
    ''' other, so a caller that tracks a status change must copy the old value across itself before
    ''' setting the new one.
    ''' </summary>
    Private _int_status As String

    ''' <summary>
    ''' Times are kept as raw text, so the format written is whatever string was assigned or read.
    ''' No parsing, time-zone handling or start-before-end check applies to time_start and time_end.
    ''' </summary>
    Private _time_start As String

    Private _time_end As String

    ''' <summary>
    ''' No member fills _time_created or _time_modified automatically. Creating or changing a record
    ''' leaves both as they were unless a caller sets them.
    ''' </summary>
    Private _time_created As String

    Private _time_modified As String

    Private _str_corporateno As String

    Private _str_invoicemarking As String

    Private _str_invoice_name As String

    ''' <summary>
    ''' The invoice address is split across separate fields with no combined form. Each one is
    ''' written or omitted on its own, so a partly filled address writes only its non-Nothing parts.
    ''' </summary>
    Private _str_invoice_address1 As String

    Private _str_invoice_address2 As String

    Private _str_invoice_postcode As String

    Private _str_invoice_city As String

    Private _str_invoice_phone As String

    Private _str_invoice_mobile As String

    Private _str_invoice_fax As String

    Private _str_invoice_email As String

    Private _str_no As String

    Private _str_notes As String

    Private _int_debitmethod As String

    ''' <summary>
    ''' Held as text, so a value such as "1250.50" or "1 250,50" is carried exactly as given. Any
    ''' arithmetic needs the caller to parse it with a chosen culture.
    ''' </summary>
    Private _int_price As String

    Private _str_pricelist As String

    Private _str_invoicetext As String

    Private _str_buyername As String

    Private _str_buyerphone As String

    Private _int_office As String

    Private _str_city As String

    Private _str_project As String

    ''' <summary>
    ''' _time_lastinvoice and _time_latestinvoice are two distinct fields with distinct elements.
    ''' Nothing here keeps them equal or derives one from the other.
    ''' </summary>
    Private _time_lastinvoice As String

    Private _int_manager As String

    Private _str_buyeremail As String

    Private _time_latestinvoice As String

    Private _str_freetextsearch As String

    ''' <summary>
    ''' Latitude and longitude are plain strings. A value like "59.33" is stored exactly as given,
    ''' and a comma-decimal value such as "59,33" is kept just as faithfully because nothing parses
    ''' it or checks its range.
    ''' </summary>
    Private _dec_latitude As String

    Private _dec_longitude As String

    ''' <summary>
    ''' The charge percent and the maximum charge are stored independently as text. No relation
    ''' between them, such as a cap applied to a computed charge, is enforced in this class.
    ''' </summary>
    Private _int_supplierinvoicechargepercent As String

    Private _int_maxsupplierinvoicecharge As String

    Private _str_xmlcode As String

    Private _time_status1 As String

    Private _int_custom2 As String

    Private _int_custom3 As String

    Private _int_custom4 As String

    Private _int_custom5 As String

    Private _int_custom6 As String

    Private _int_custom7 As String

    Private _int_custom8 As String

    Private _int_custom9 As String

    Private _str_customtext1 As String

    Private _str_customtext2 As String

    Private _str_customtext3 As String

    Private _str_customtext4 As String

    Private _str_customtext5 As String

    Private _str_customtext6 As String

    Private _str_customtext7 As String

    Private _str_customtext8 As String

    Private _str_customtext9 As String

    ''' <summary>
    ''' Stored as text like the other fields, so flag values such as "0", "1" or "true" all pass
    ''' through unchanged and none is treated as a boolean here.
    ''' </summary>
    Private _int_terminatedwithoutfinalinvoice As String

    ''' <summary>
    ''' Like str_custom1_xmldata, the two fields after this one carry any embedded markup as escaped
    ''' text rather than as nested elements.
    ''' </summary>
    Private _str_custom1_xmldata As String

    Private _str_custom2_xmldata As String

    Private _str_custom3_xmldata As String

    ''' <summary>
    ''' The root attribute on the class fixes the element name and an empty namespace. Deserializing
    ''' a document whose root element has another name, or sits in a namespace, throws
    ''' InvalidOperationException instead of producing a record.
    ''' </summary>
    Private _str_customer_category As String

    '''<remarks/>
    Public Property int_status_previous() As String
        Get
            ' Every getter in this class returns the stored reference unchanged. Reading a
            ' property that was never set, or whose element was missing from the XML, therefore
            ' gives Nothing rather than an empty string.
            Return Me._int_status_previous
        End Get
        Set
            ' Every setter accepts any string, including Nothing and empty. Nothing makes the
            ' serializer omit this element on writing. An empty string instead writes an empty
            ' element, which reads back as an empty string, so the two cases stay distinguishable
            ' through a round trip.
            Me._int_status_previous = value
        End Set
    End Property

    '''<remarks/>
    Public Property id() As String
        Get
            ' Renaming this or any other public property changes the element name the serializer
            ' writes and expects. Element names match case-sensitively, so an existing document
            ' with an id element would no longer fill a renamed property.
            Return Me._id
        End Get
        Set
            ' Deserialization assigns values through these setters. Any check or side effect added
            ' to a setter therefore runs for every record read from XML, as well as for direct
            ' assignments in code.
            Me._id = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_project0() As String
        Get
            Return Me._int_project0
        End Get
        Set
            Me._int_project0 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_project1() As String
        Get
            Return Me._int_project1
        End Get
        Set
            Me._int_project1 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_project2() As String
        Get
            Return Me._int_project2
        End Get
        Set
            Me._int_project2 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_company() As String
        Get
            Return Me._int_company
        End Get
        Set
            Me._int_company = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_jobtype() As String
        Get
            Return Me._str_jobtype
        End Get
        Set
            Me._str_jobtype = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom1() As String
        Get
            Return Me._int_custom1
        End Get
        Set
            Me._int_custom1 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_workingsite() As String
        Get
            Return Me._str_workingsite
        End Get
        Set
            Me._str_workingsite = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_assigner() As String
        Get
            Return Me._str_assigner
        End Get
        Set
            Me._str_assigner = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_comment() As String
        Get
            Return Me._str_comment
        End Get
        Set
            Me._str_comment = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoiceno() As String
        Get
            Return Me._str_invoiceno
        End Get
        Set
            Me._str_invoiceno = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_status() As String
        Get
            Return Me._int_status
        End Get
        Set
            Me._int_status = value
        End Set
    End Property

    '''<remarks/>
    Public Property time_start() As String
        Get
            Return Me._time_start
        End Get
        Set
            Me._time_start = value
        End Set
    End Property

    '''<remarks/>
    Public Property time_end() As String
        Get
            Return Me._time_end
        End Get
        Set
            Me._time_end = value
        End Set
    End Property

    '''<remarks/>
    Public Property time_created() As String
        Get
            Return Me._time_created
        End Get
        Set
            Me._time_created = value
        End Set
    End Property

    '''<remarks/>
    Public Property time_modified() As String
        Get
            Return Me._time_modified
        End Get
        Set
            Me._time_modified = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_corporateno() As String
        Get
            Return Me._str_corporateno
        End Get
        Set
            Me._str_corporateno = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoicemarking() As String
        Get
            Return Me._str_invoicemarking
        End Get
        Set
            Me._str_invoicemarking = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_name() As String
        Get
            Return Me._str_invoice_name
        End Get
        Set
            Me._str_invoice_name = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_address1() As String
        Get
            Return Me._str_invoice_address1
        End Get
        Set
            Me._str_invoice_address1 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_address2() As String
        Get
            Return Me._str_invoice_address2
        End Get
        Set
            Me._str_invoice_address2 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_postcode() As String
        Get
            Return Me._str_invoice_postcode
        End Get
        Set
            Me._str_invoice_postcode = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_city() As String
        Get
            Return Me._str_invoice_city
        End Get
        Set
            Me._str_invoice_city = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_phone() As String
        Get
            Return Me._str_invoice_phone
        End Get
        Set
            Me._str_invoice_phone = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_mobile() As String
        Get
            Return Me._str_invoice_mobile
        End Get
        Set
            Me._str_invoice_mobile = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_fax() As String
        Get
            Return Me._str_invoice_fax
        End Get
        Set
            Me._str_invoice_fax = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoice_email() As String
        Get
            Return Me._str_invoice_email
        End Get
        Set
            Me._str_invoice_email = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_no() As String
        Get
            Return Me._str_no
        End Get
        Set
            Me._str_no = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_notes() As String
        Get
            Return Me._str_notes
        End Get
        Set
            Me._str_notes = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_debitmethod() As String
        Get
            Return Me._int_debitmethod
        End Get
        Set
            Me._int_debitmethod = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_price() As String
        Get
            Return Me._int_price
        End Get
        Set
            Me._int_price = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_pricelist() As String
        Get
            Return Me._str_pricelist
        End Get
        Set
            Me._str_pricelist = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_invoicetext() As String
        Get
            Return Me._str_invoicetext
        End Get
        Set
            Me._str_invoicetext = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_buyername() As String
        Get
            Return Me._str_buyername
        End Get
        Set
            Me._str_buyername = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_buyerphone() As String
        Get
            Return Me._str_buyerphone
        End Get
        Set
            Me._str_buyerphone = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_office() As String
        Get
            Return Me._int_office
        End Get
        Set
            Me._int_office = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_city() As String
        Get
            Return Me._str_city
        End Get
        Set
            Me._str_city = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_project() As String
        Get
            Return Me._str_project
        End Get
        Set
            Me._str_project = value
        End Set
    End Property

    '''<remarks/>
    Public Property time_lastinvoice() As String
        Get
            Return Me._time_lastinvoice
        End Get
        Set
            Me._time_lastinvoice = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_manager() As String
        Get
            Return Me._int_manager
        End Get
        Set
            Me._int_manager = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_buyeremail() As String
        Get
            Return Me._str_buyeremail
        End Get
        Set
            Me._str_buyeremail = value
        End Set
    End Property

    '''<remarks/>
    Public Property time_latestinvoice() As String
        Get
            Return Me._time_latestinvoice
        End Get
        Set
            Me._time_latestinvoice = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_freetextsearch() As String
        Get
            Return Me._str_freetextsearch
        End Get
        Set
            Me._str_freetextsearch = value
        End Set
    End Property

    '''<remarks/>
    Public Property dec_latitude() As String
        Get
            Return Me._dec_latitude
        End Get
        Set
            Me._dec_latitude = value
        End Set
    End Property

    '''<remarks/>
    Public Property dec_longitude() As String
        Get
            Return Me._dec_longitude
        End Get
        Set
            Me._dec_longitude = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_supplierinvoicechargepercent() As String
        Get
            Return Me._int_supplierinvoicechargepercent
        End Get
        Set
            Me._int_supplierinvoicechargepercent = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_maxsupplierinvoicecharge() As String
        Get
            Return Me._int_maxsupplierinvoicecharge
        End Get
        Set
            Me._int_maxsupplierinvoicecharge = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_xmlcode() As String
        Get
            Return Me._str_xmlcode
        End Get
        Set
            Me._str_xmlcode = value
        End Set
    End Property

    '''<remarks/>
    Public Property time_status1() As String
        Get
            Return Me._time_status1
        End Get
        Set
            Me._time_status1 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom2() As String
        Get
            Return Me._int_custom2
        End Get
        Set
            Me._int_custom2 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom3() As String
        Get
            Return Me._int_custom3
        End Get
        Set
            Me._int_custom3 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom4() As String
        Get
            Return Me._int_custom4
        End Get
        Set
            Me._int_custom4 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom5() As String
        Get
            Return Me._int_custom5
        End Get
        Set
            Me._int_custom5 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom6() As String
        Get
            Return Me._int_custom6
        End Get
        Set
            Me._int_custom6 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom7() As String
        Get
            Return Me._int_custom7
        End Get
        Set
            Me._int_custom7 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom8() As String
        Get
            Return Me._int_custom8
        End Get
        Set
            Me._int_custom8 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_custom9() As String
        Get
            Return Me._int_custom9
        End Get
        Set
            Me._int_custom9 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext1() As String
        Get
            Return Me._str_customtext1
        End Get
        Set
            Me._str_customtext1 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext2() As String
        Get
            Return Me._str_customtext2
        End Get
        Set
            Me._str_customtext2 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext3() As String
        Get
            Return Me._str_customtext3
        End Get
        Set
            Me._str_customtext3 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext4() As String
        Get
            Return Me._str_customtext4
        End Get
        Set
            Me._str_customtext4 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext5() As String
        Get
            Return Me._str_customtext5
        End Get
        Set
            Me._str_customtext5 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext6() As String
        Get
            Return Me._str_customtext6
        End Get
        Set
            Me._str_customtext6 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext7() As String
        Get
            Return Me._str_customtext7
        End Get
        Set
            Me._str_customtext7 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext8() As String
        Get
            Return Me._str_customtext8
        End Get
        Set
            Me._str_customtext8 = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customtext9() As String
        Get
            Return Me._str_customtext9
        End Get
        Set
            Me._str_customtext9 = value
        End Set
    End Property

    '''<remarks/>
    Public Property int_terminatedwithoutfinalinvoice() As String
        Get
            Return Me._int_terminatedwithoutfinalinvoice
        End Get
        Set
            Me._int_terminatedwithoutfinalinvoice = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_custom1_xmldata() As String
        Get
            ' Any markup in this string is escaped on writing, so "<a/>" is written as
            ' "&lt;a/&gt;" and restored on reading. It round-trips as text and never becomes child
            ' elements of this record.
            Return Me._str_custom1_xmldata
        End Get
        Set
            ' No check is made that the assigned text is well-formed XML. Malformed markup is
            ' escaped and round-trips just like any other text.
            Me._str_custom1_xmldata = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_custom2_xmldata() As String
        Get
            Return Me._str_custom2_xmldata
        End Get
        Set
            Me._str_custom2_xmldata = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_custom3_xmldata() As String
        Get
            Return Me._str_custom3_xmldata
        End Get
        Set
            Me._str_custom3_xmldata = value
        End Set
    End Property

    '''<remarks/>
    Public Property str_customer_category() As String
        Get
            ' When reading, the serializer skips any element that matches no property here instead
            ' of failing. A document carrying extra fields still loads into the known properties.
            Return Me._str_customer_category
        End Get
        Set
            ' A field added after this one needs its own public property with both a getter and a
            ' setter. The serializer writes and reads only public read-write members, so a field
            ' without such a property never appears in the XML.
            Me._str_customer_category = value
        End Set
    End Property
End Class
End Namespace
