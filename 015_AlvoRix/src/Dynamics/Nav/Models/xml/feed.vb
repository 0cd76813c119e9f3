Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models.xml

    ''' <summary>
    ''' An Atom feed for an OData write, one entry per record.
    ''' </summary>
    <XmlType(AnonymousType:=True, [Namespace]:="http://www.w3.org/2005/Atom")>
    <XmlRoot("feed", [Namespace]:="http://www.w3.org/2005/Atom", IsNullable:=False)>
    Public Class feed
        ''' <summary>
        ''' The attribute is placed in the XML namespace, so it is written as xml:base on the feed
        ''' element.
        ''' </summary>
        <XmlAttribute("base", [Namespace]:="http://www.w3.org/XML/1998/namespace")>
        Public Property base As String
        ''' <summary>
        ''' Members without an attribute become child elements named like the property, in the Atom
        ''' namespace that XmlType gives this class.
        ''' </summary>
        Public Property id As String
        Public Property title As feedTitle
        Public Property updated As Date
        Public Property link As feedLink
        ''' <summary>
        ''' XmlElement on an array writes each item as its own entry element, with no wrapping
        ''' element. A Nothing array writes no entries.
        ''' </summary>
        <XmlElement("entry")>
        Public Property entry As feedEntry()
    End Class

    <XmlType(AnonymousType:=True, [Namespace]:="http://www.w3.org/2005/Atom")>
    Public Class feedTitle
        ''' <summary>
        ''' For example, a type of "text" and a Value of "Jobs" write a title element with
        ''' type="text" and the text Jobs.
        ''' </summary>
        <XmlAttribute()>
        Public Property type As String
        <XmlText()>
        Public Property Value As String
    End Class

    <XmlType(AnonymousType:=True, [Namespace]:="http://www.w3.org/2005/Atom")>
    Public Class feedLink
        <XmlAttribute()>
        Public Property rel As String
        <XmlAttribute()>
        Public Property title As String
        <XmlAttribute()>
        Public Property href As String
    End Class

    ''' <summary>
    ''' One record: its content holds the m:properties of the record.
    ''' </summary>
    <XmlType(AnonymousType:=True, [Namespace]:="http://www.w3.org/2005/Atom")>
    Public Class feedEntry
        Public Property content As feedEntryContent
    End Class

    <XmlType(AnonymousType:=True, [Namespace]:="http://www.w3.org/2005/Atom")>
    Public Class feedEntryContent
        ''' <summary>
        ''' The default makes every content element declare application/xml unless a caller changes
        ''' it.
        ''' </summary>
        <XmlAttribute()>
        Public Property type As String = "application/xml"
        ''' <summary>
        ''' The properties element is placed in the metadata (m:) namespace, while its own children
        ''' take the data services (d:) namespace from the properties class.
        ''' </summary>
        <XmlElement([Namespace]:="http://schemas.microsoft.com/ado/2007/08/dataservices/metadata")>
        Public Property properties As properties
    End Class

End Namespace
