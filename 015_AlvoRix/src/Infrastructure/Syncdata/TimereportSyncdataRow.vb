' Holds one TimereportSyncdataRow record as plain text so that XmlSerializer can map XML elements
' onto it and back. Each private field backs exactly one public read/write property. There are no
' XmlElement attributes, so the serializer uses the property names as element names, and renaming
' a property changes the XML it expects. No member converts, validates or links values. Callers
' parse whatever they need after deserialization.
Namespace Infrastructure.Syncdata
''' <summary>
''' AnonymousType:=True keeps the serializer from treating this as a named schema type, so it
''' matches a row element declared inline within its parent's definition. The class still needs the
''' implicit public parameterless constructor it gets from declaring no constructor at all.
''' </summary>
<System.Xml.Serialization.XmlType(AnonymousType:=True)> _
Public Class TimereportSyncdataRow
        
    ''' <summary>
    ''' Every backing field is a String whatever its int_, dec_ or time_ prefix. A malformed number
    ''' or date in the XML therefore deserializes without error and only fails where a caller later
    ''' parses it.
    ''' </summary>
    Private _id As String
    
    Private _int_timereport As String
    
    Private _int_line_no As String
    
    Private _str_article_no As String
    
    Private _str_name As String
    
    ''' <summary>
    ''' Decimal-looking values such as this one are kept as the exact text received.
    ''' Culture-dependent separators, such as a comma versus a point, are not normalized here, so
    ''' parse with an explicit culture.
    ''' </summary>
    Private _dec_quantity As String
    
    Private _int_unit As String
    
    Private _str_unit As String
    
    Private _dec_price As String
    
    Private _dec_pricebuy As String
    
    Private _int_producttype As String
    
    Private _int_exclude As String
    
    ''' <summary>
    ''' Timestamps also stay as raw text in whatever format the XML carried. Comparing two of them
    ''' as strings orders them correctly only when both share a sortable layout.
    ''' </summary>
    Private _time_created As String
    
    Private _time_modified As String
    
    Private _str_imported_articleno As String
    
    Private _str_imported_name As String
    
    Private _int_nocost As String
    
    Private _dec_discount As String
    
    Private _dec_adjustedquantity As String
    
    Private _int_adjusted As String
    
    Private _str_imported_salaryarticleno As String
    
    Private _int_supplier As String
    
    Private _int_imported_edinote As String
    
    ''' <summary>
    ''' The flags value arrives as text, so any bit test first needs a conversion to an integer
    ''' type.
    ''' </summary>
    Private _int_flags As String
    
    Private _int_vehicle As String
    
    Private _int_sessionid As String
    
    Private _int_copyid As String
    
    Private _str_category As String
                 
    ''' <summary>
    ''' XmlSerializer reads and writes through these properties. A field without a public property,
    ''' or a property made read-only, would drop out of the XML without any error.
    ''' </summary>
    Public Property id() As String
        Get
            Return Me._id
        End Get
        Set
            ' Setters store the value unchanged, including Nothing. When an element is absent from
            ' the XML, its setter is never called and the property stays Nothing, which
            ' serialization then omits instead of writing an empty element.
            Me._id = value
        End Set
    End Property
    
    Public Property int_timereport() As String
        Get
            Return Me._int_timereport
        End Get
        Set
            Me._int_timereport = value
        End Set
    End Property
    
    Public Property int_line_no() As String
        Get
            Return Me._int_line_no
        End Get
        Set
            Me._int_line_no = value
        End Set
    End Property
    
    Public Property str_article_no() As String
        Get
            Return Me._str_article_no
        End Get
        Set
            Me._str_article_no = value
        End Set
    End Property
    
    Public Property str_name() As String
        Get
            Return Me._str_name
        End Get
        Set
            Me._str_name = value
        End Set
    End Property
    
    ''' <summary>
    ''' Quantity is not checked against the adjusted quantity or any other field; each property is
    ''' independent.
    ''' </summary>
    Public Property dec_quantity() As String
        Get
            Return Me._dec_quantity
        End Get
        Set
            Me._dec_quantity = value
        End Set
    End Property
    
    Public Property int_unit() As String
        Get
            Return Me._int_unit
        End Get
        Set
            Me._int_unit = value
        End Set
    End Property
    
    Public Property str_unit() As String
        Get
            Return Me._str_unit
        End Get
        Set
            Me._str_unit = value
        End Set
    End Property
    
    Public Property dec_price() As String
        Get
            Return Me._dec_price
        End Get
        Set
            Me._dec_price = value
        End Set
    End Property
    
    Public Property dec_pricebuy() As String
        Get
            Return Me._dec_pricebuy
        End Get
        Set
            Me._dec_pricebuy = value
        End Set
    End Property
    
    Public Property int_producttype() As String
        Get
            Return Me._int_producttype
        End Get
        Set
            Me._int_producttype = value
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
    
    ''' <summary>
    ''' Neither timestamp is set automatically. Both hold only what the XML or a caller supplies.
    ''' </summary>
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
    
    Public Property str_imported_articleno() As String
        Get
            Return Me._str_imported_articleno
        End Get
        Set
            Me._str_imported_articleno = value
        End Set
    End Property
    
    Public Property str_imported_name() As String
        Get
            Return Me._str_imported_name
        End Get
        Set
            Me._str_imported_name = value
        End Set
    End Property
    
    Public Property int_nocost() As String
        Get
            Return Me._int_nocost
        End Get
        Set
            Me._int_nocost = value
        End Set
    End Property
    
    Public Property dec_discount() As String
        Get
            Return Me._dec_discount
        End Get
        Set
            Me._dec_discount = value
        End Set
    End Property
    
    Public Property dec_adjustedquantity() As String
        Get
            Return Me._dec_adjustedquantity
        End Get
        Set
            Me._dec_adjustedquantity = value
        End Set
    End Property
    
    Public Property int_adjusted() As String
        Get
            Return Me._int_adjusted
        End Get
        Set
            Me._int_adjusted = value
        End Set
    End Property
    
    Public Property str_imported_salaryarticleno() As String
        Get
            Return Me._str_imported_salaryarticleno
        End Get
        Set
            Me._str_imported_salaryarticleno = value
        End Set
    End Property
    
    Public Property int_supplier() As String
        Get
            Return Me._int_supplier
        End Get
        Set
            Me._int_supplier = value
        End Set
    End Property
    
    Public Property int_imported_edinote() As String
        Get
            Return Me._int_imported_edinote
        End Get
        Set
            Me._int_imported_edinote = value
        End Set
    End Property
    
    Public Property int_flags() As String
        Get
            Return Me._int_flags
        End Get
        Set
            Me._int_flags = value
        End Set
    End Property
    
    Public Property int_vehicle() As String
        Get
            Return Me._int_vehicle
        End Get
        Set
            Me._int_vehicle = value
        End Set
    End Property
    
    Public Property int_sessionid() As String
        Get
            Return Me._int_sessionid
        End Get
        Set
            Me._int_sessionid = value
        End Set
    End Property
    
    Public Property int_copyid() As String
        Get
            Return Me._int_copyid
        End Get
        Set
            Me._int_copyid = value
        End Set
    End Property
    
    ''' <summary>
    ''' On serialization, elements are written in member declaration order, so a new property added
    ''' after this one appears last in the output.
    ''' </summary>
    Public Property str_category() As String
        Get
            Return Me._str_category
        End Get
        Set
            Me._str_category = value
        End Set
    End Property    

End Class
End Namespace
