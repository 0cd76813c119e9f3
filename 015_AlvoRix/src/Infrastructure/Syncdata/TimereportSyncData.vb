' Maps a time report to and from XML through XmlSerializer. TimereportSyncData is the root
' element, each public property becomes one child element, and its row property holds the report's
' lines as repeated row elements. Unlike the supplier invoice classes, most scalars here are
' typed. Integer properties need whole-number text when deserialized, time_date is written in the
' XML date form, time_yearmonth is marked with the year-month schema type, and five status-time
' properties are typed Object. The class holds data only, and no member reads or updates another.
Namespace Infrastructure.Syncdata
''' <summary>
''' As with the supplier invoice root, the element has no XML namespace, a Nothing root is not
''' written as xsi:nil, and the type stays anonymous in a generated schema.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Public Class TimereportSyncData
    
    ''' <summary>
    ''' Integer fields start at 0, so an element missing from the XML leaves 0, which cannot be told
    ''' apart from an explicit 0. On write, every Integer property is emitted, even when it is 0.
    ''' Empty or non-numeric text in any Integer element makes Deserialize throw
    ''' InvalidOperationException.
    ''' </summary>
    Private _int_status_previous As Integer
    
    Private _id As Integer
    
    Private _int_workorder As Integer
    
    Private _int_salesman As Integer
    
    Private _str_description As String
    
    ''' <summary>
    ''' If never set, this holds the Date type's minimum value, and that value is written out,
    ''' because value types are always serialized.
    ''' </summary>
    Private _time_date As Date
    
    Private _int_category As Integer
    
    Private _int_status As Integer
    
    ''' <summary>
    ''' time_created and time_modified are plain strings with no DataType, so any text passes, in
    ''' contrast to the typed time_date.
    ''' </summary>
    Private _time_created As String
    
    Private _time_modified As String
    
    Private _str_comment As String
    
    Private _str_other As String
    
    Private _str_diary As String
    
    Private _str_starttime As String
    
    Private _str_endtime As String
    
    Private _int_mobile As Integer
    
    Private _int_nextattester As Integer
    
    Private _str_invoicetext As String
    
    Private _time_yearmonth As String
    
    Private _int_vehicle As Integer
    
    Private _time_status0 As String
    
    ''' <summary>
    ''' time_status1 to time_status5 are Object while time_status0 is String. On write, the
    ''' serializer adds an xsi:type naming the runtime type. On read, an element with no xsi:type
    ''' comes back as an array of XML nodes, so callers cannot cast these straight to String or
    ''' Date.
    ''' </summary>
    Private _time_status1 As Object
    
    Private _time_status2 As Object
    
    Private _time_status3 As Object
    
    Private _time_status4 As Object
    
    Private _time_status5 As Object
    
    Private _int_company As Integer
    
    Private _int_office As Integer
    
    ''' <summary>
    ''' Despite its str_ prefix, this is an Integer, so the element must hold whole-number text.
    ''' That differs from the String-typed str_project on SupplierinvoiceSyncdata.
    ''' </summary>
    Private _str_project As Integer
    
    ''' <summary>
    ''' Any XML markup held in this string is escaped on write and unescaped on read. It travels as
    ''' text, not as child elements of the report.
    ''' </summary>
    Private _str_project_custom3_xmldata As String
    
    Private _row() As TimereportSyncdataRow
    
    Public Property int_status_previous() As Integer
        Get
            Return Me._int_status_previous
        End Get
        Set
            Me._int_status_previous = value
        End Set
    End Property
    
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set
            Me._id = value
        End Set
    End Property
    
    Public Property int_workorder() As Integer
        Get
            Return Me._int_workorder
        End Get
        Set
            Me._int_workorder = value
        End Set
    End Property
    
    Public Property int_salesman() As Integer
        Get
            Return Me._int_salesman
        End Get
        Set
            Me._int_salesman = value
        End Set
    End Property
    
    Public Property str_description() As String
        Get
            Return Me._str_description
        End Get
        Set
            Me._str_description = value
        End Set
    End Property
    
    ''' <summary>
    ''' DataType "date" writes only the day portion in xsd:date form, so a time of day set on this
    ''' value is lost on the way out, and reading back yields midnight of that day.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
    Public Property time_date() As Date
        Get
            Return Me._time_date
        End Get
        Set
            Me._time_date = value
        End Set
    End Property
    
    Public Property int_category() As Integer
        Get
            Return Me._int_category
        End Get
        Set
            Me._int_category = value
        End Set
    End Property
    
    Public Property int_status() As Integer
        Get
            Return Me._int_status
        End Get
        Set
            Me._int_status = value
        End Set
    End Property
    
    Public Property time_created() As String
        Get
            Return Me._time_created
        End Get
        Set
            Me._time_created = value
        End Set
    End Property
    
    Public Property time_modified() As String
        Get
            Return Me._time_modified
        End Get
        Set
            Me._time_modified = value
        End Set
    End Property
    
    Public Property str_comment() As String
        Get
            Return Me._str_comment
        End Get
        Set
            Me._str_comment = value
        End Set
    End Property
    
    Public Property str_other() As String
        Get
            Return Me._str_other
        End Get
        Set
            Me._str_other = value
        End Set
    End Property
    
    Public Property str_diary() As String
        Get
            Return Me._str_diary
        End Get
        Set
            Me._str_diary = value
        End Set
    End Property
    
    Public Property str_starttime() As String
        Get
            Return Me._str_starttime
        End Get
        Set
            Me._str_starttime = value
        End Set
    End Property
    
    Public Property str_endtime() As String
        Get
            Return Me._str_endtime
        End Get
        Set
            Me._str_endtime = value
        End Set
    End Property
    
    Public Property int_mobile() As Integer
        Get
            Return Me._int_mobile
        End Get
        Set
            Me._int_mobile = value
        End Set
    End Property
    
    Public Property int_nextattester() As Integer
        Get
            Return Me._int_nextattester
        End Get
        Set
            Me._int_nextattester = value
        End Set
    End Property
    
    Public Property str_invoicetext() As String
        Get
            Return Me._str_invoicetext
        End Get
        Set
            Me._str_invoicetext = value
        End Set
    End Property
    
    ''' <summary>
    ''' This marks the element's schema type as gYearMonth, but the value is held as a String. The
    ''' caller must supply text in that year-month form itself.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="gYearMonth")>  _
    Public Property time_yearmonth() As String
        Get
            Return Me._time_yearmonth
        End Get
        Set
            Me._time_yearmonth = value
        End Set
    End Property
    
    Public Property int_vehicle() As Integer
        Get
            Return Me._int_vehicle
        End Get
        Set
            Me._int_vehicle = value
        End Set
    End Property
    
    Public Property time_status0() As String
        Get
            Return Me._time_status0
        End Get
        Set
            Me._time_status0 = value
        End Set
    End Property
    
    ''' <summary>
    ''' When Nothing, this element is left out on write. When it holds a Date or String, the element
    ''' is written with a matching xsi:type, which is what lets it round-trip to the same runtime
    ''' type.
    ''' </summary>
    Public Property time_status1() As Object
        Get
            Return Me._time_status1
        End Get
        Set
            Me._time_status1 = value
        End Set
    End Property
    
    Public Property time_status2() As Object
        Get
            Return Me._time_status2
        End Get
        Set
            Me._time_status2 = value
        End Set
    End Property
    
    Public Property time_status3() As Object
        Get
            Return Me._time_status3
        End Get
        Set
            Me._time_status3 = value
        End Set
    End Property
    
    Public Property time_status4() As Object
        Get
            Return Me._time_status4
        End Get
        Set
            Me._time_status4 = value
        End Set
    End Property
    
    Public Property time_status5() As Object
        Get
            Return Me._time_status5
        End Get
        Set
            Me._time_status5 = value
        End Set
    End Property
    
    Public Property int_company() As Integer
        Get
            Return Me._int_company
        End Get
        Set
            Me._int_company = value
        End Set
    End Property
    
    Public Property int_office() As Integer
        Get
            Return Me._int_office
        End Get
        Set
            Me._int_office = value
        End Set
    End Property
    
    ''' <summary>
    ''' The getter returns the stored Integer, so an unset report yields 0 here rather than Nothing.
    ''' </summary>
    Public Property str_project() As Integer
        Get
            Return Me._str_project
        End Get
        Set
            Me._str_project = value
        End Set
    End Property
    
    Public Property str_project_custom3_xmldata() As String
        Get
            Return Me._str_project_custom3_xmldata
        End Get
        Set
            Me._str_project_custom3_xmldata = value
        End Set
    End Property
    
    ''' <summary>
    ''' This flattens the lines into sibling &lt;row&gt; elements directly under the root, matching
    ''' the layout of the supplier invoice. Removing the attribute would wrap them in a container
    ''' element and break existing documents.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("row")>  _
    Public Property row() As TimereportSyncdataRow()
        Get
            Return Me._row
        End Get
        Set
            Me._row = value
        End Set
    End Property
End Class
End Namespace
