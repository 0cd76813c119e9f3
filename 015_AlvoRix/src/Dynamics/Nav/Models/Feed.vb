Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models

    ''' <summary>
    ''' One page of an OData Atom feed as read from NAV: an Entry per record, each with its Content
    ''' filled from the entry's m:properties. An empty Feed has no entries.
    ''' </summary>
    <XmlRoot("feed", [Namespace]:="http://www.w3.org/2005/Atom")>
    Public Class Feed
        <XmlElement("id")>
        Public Property Id As String
        <XmlElement("title")>
        Public Property Title As String
        <XmlElement("updated")>
        Public Property Updated As Date
        <XmlElement("entry")>
        Public Property Entries As New List(Of Entry)

        Public Sub New()
        End Sub

        Public Sub New(document As XDocument)
            Dim atom As XNamespace = "http://www.w3.org/2005/Atom"
            Dim metadata As XNamespace = "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata"
            Id = document.Root.Element(atom + "id")?.Value
            Title = document.Root.Element(atom + "title")?.Value
            Dim updatedText = document.Root.Element(atom + "updated")?.Value
            If updatedText IsNot Nothing Then Updated = DateTime.Parse(updatedText)
            For Each e In document.Root.Elements(atom + "entry")
                Dim entry As New Entry(e)
                entry.Content = New Content(e.Descendants(metadata + "properties").Elements())
                Entries.Add(entry)
            Next
        End Sub
    End Class

End Namespace
