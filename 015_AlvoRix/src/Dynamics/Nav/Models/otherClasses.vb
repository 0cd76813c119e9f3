' Turns Atom feed XML into model objects. Both Entry constructors read the id, category term, link
' href, title, updated time and author name from Atom-namespace descendants, then give Content an
' empty property list to fill later. ContentOld instead builds its collection directly, with one
' key/value property per XML element.
Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models

    Public Class Link

        Public Property Rel() As String
        Public Property Title() As String
        Public Property Href() As String

    End Class

    Public Class Entry

        <XmlElement("id")>
        Public Property Id() As String

        <XmlElement("category")>
        Public Property Category() As String

        <XmlElement("link")>
        Public Property Link() As Link

        <XmlElement("title")>
        Public Property Title() As String

        <XmlElement("updated")>
        Public Property Updated() As Date

        <XmlElement("author")>
        Public Property Author() As String

        <XmlElement("content")>
        Public Property Content() As Content

        Public Sub New()

        End Sub

        ''' <summary>
        ''' VB's Value on an element sequence returns the first element's text, or Nothing when no
        ''' element matches.
        ''' </summary>
        Public Sub New(entry As XDocument)

            Me.Id = entry.Descendants(XName.Get("id", "http://www.w3.org/2005/Atom")).Value
            ' First throws when no category element carries a term attribute, so an entry without
            ' a category fails to construct.
            Me.Category = entry.Descendants(XName.Get("category", "http://www.w3.org/2005/Atom"))?.Attributes("term").First().Value

            Me.Link = New Link() With {.Href = entry.Descendants(XName.Get("link", "http://www.w3.org/2005/Atom")).Attributes("href").First().Value}
            Me.Title = entry.Descendants(XName.Get("title", "http://www.w3.org/2005/Atom"))?.Value
            ' Parse uses the current culture, and a missing updated element passes Nothing, which
            ' makes Parse throw.
            Me.Updated = DateTime.Parse(entry.Descendants(XName.Get("updated", "http://www.w3.org/2005/Atom"))?.Value)
            Me.Author = entry.Descendants(XName.Get("author", "http://www.w3.org/2005/Atom")).Descendants(XName.Get("name", "http://www.w3.org/2005/Atom")).Value

            Me.Content = New Content() With {.Properties = New List(Of AlvoRix.Dynamics.Nav.Models.NavProperty)()}
        End Sub

        ''' <summary>
        ''' Uses the same extraction as the XDocument overload, but searches only this element's
        ''' descendants.
        ''' </summary>
        Public Sub New(entry As XElement)

            Me.Id = entry.Descendants(XName.Get("id", "http://www.w3.org/2005/Atom")).Value
            Me.Category = entry.Descendants(XName.Get("category", "http://www.w3.org/2005/Atom")).Attributes("term").First().Value

            Me.Link = New Link() With {.Href = entry.Descendants(XName.Get("link", "http://www.w3.org/2005/Atom")).Attributes("href").First().Value}
            Me.Title = entry.Descendants(XName.Get("title", "http://www.w3.org/2005/Atom")).Value
            Me.Updated = DateTime.Parse(entry.Descendants(XName.Get("updated", "http://www.w3.org/2005/Atom")).Value)
            Me.Author = entry.Descendants(XName.Get("author", "http://www.w3.org/2005/Atom")).Descendants(XName.Get("name", "http://www.w3.org/2005/Atom")).Value

            Me.Content = New Content() With {.Properties = New List(Of AlvoRix.Dynamics.Nav.Models.NavProperty)()}
        End Sub

        Public Overrides Function ToString() As String
            ' Fields are joined with no separator, and a Content left as Nothing by the
            ' parameterless constructor makes this throw.
            Return $"{Id}{Category}{Title}{Updated}{Content.ToString()}"
        End Function

    End Class
    Public Class ContentOld

        Public Property Properties As NavPropertyCollectionOld

        Public Sub New()

        End Sub
        Public Overrides Function ToString() As String
            ' Returns the count of parsed properties, and throws if Properties is still Nothing
            ' after the parameterless constructor.
            Return $"{Properties.Properties.Count}"
        End Function
        ''' <summary>
        ''' Each element becomes one NavProperty keyed by its local name; for example, d:Amount with
        ''' text 12.5 gives Key Amount and Value 12.5. Any failure is rethrown wrapped, with the
        ''' cause kept as the inner exception.
        ''' </summary>
        Public Sub New(props As IEnumerable(Of XElement))
            Try
                Me.Properties = New NavPropertyCollectionOld
                For Each prop In props
                    Properties.Properties.Add(New NavProperty() With {.Key = prop.Name.LocalName.ToString(), .Value = prop.Value})
                Next
            Catch ex As Exception
                Throw New Exception("Error parsing props to Properties collection", ex)
            End Try
        End Sub
    End Class

End Namespace
