' Holds a record's fields as key/value pairs. The XElement constructor fills the Properties list
' from element local names and values. The default indexer reads, adds or updates entries in that
' list by key. WriteXml instead emits PropertiesArray, so that array must be filled before the
' object is serialized.
Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models

    Public Class Content
        Implements IXmlSerializable
        <XmlIgnore()>
        Public Property Properties As List(Of NavProperty)
        Public Property PropertiesArray As NavProperty()
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Returns the number of entries, for example "3" for three properties. It needs Properties
        ''' to be set first.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format(
                "{0}",
                Properties.Count
            )
        End Function
        Public Sub New(props As IEnumerable(Of Global.System.Xml.Linq.XElement))
            Try
                Me.Properties = New List(Of NavProperty)
                ' Only the local name is kept, so elements that differ only by namespace become
                ' duplicate keys, which the indexer getter then rejects.
                For Each e In props
                    Me.Properties.Add(
                        New NavProperty With {
                            .Key = e.Name.LocalName.ToString(),
                            .Value = e.Value
                        }
                    )
                Next
            Catch ex As Exception
                Throw New Exception("Error parsing props to Properties collection", ex)
            End Try
        End Sub
        Default Public Property Item(ByVal key As String) As String
            Get
                Try
                    ' For a missing key, SingleOrDefault returns Nothing and reading .Value
                    ' throws, which lands in the general catch below. Two or more entries with the
                    ' key throw InvalidOperationException and go to the first catch.
                    Return Me.Properties.SingleOrDefault(Function(p) p.Key = key).Value
                Catch iex As InvalidOperationException
                    Dim allValues As String = Join(Me.Properties.Select(Function(p) String.Format("{0}: {1}", p.Key, p.Value)).ToArray(), ", ")
                    ' With key "No" held twice with values 10 and 20, keyValues becomes "No: 10,
                    ' No: 20", and allValues lists every pair in the same form.
                    Dim keyValues As String = Join(Me.Properties.Where(Function(p) p.Key = key).Select(Function(p) String.Format("{0}: {1}", p.Key, p.Value)).ToArray(), ", ")
                    Throw New Exception(
                        String.Format(
                            "Error getting value of key = {0}, Values found on {1}: {2} in propseries: {3}",
                            key,
                            key,
                            keyValues,
                            allValues
                            ),
                        iex)
                Catch ex As Exception
                    Throw New Exception(
                        String.Format(
                            "Error getting value of key = {0}",
                             key),
                         ex)
                End Try
            End Get
            Set(value As String)
                Try
                    ' Adds an entry on first use of a key and otherwise updates it in place. If
                    ' the key already appears twice, Single throws and the setter wraps that
                    ' exception.
                    If Not Me.Properties.Any(Function(p) p.Key = key) Then
                        Me.Properties.Add(New NavProperty With {.Key = key, .Value = value})
                    Else
                        Me.Properties.Single(Function(p) p.Key = key).Value = value
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format("Error setting Value: {0} to Key: {1}", value, key), ex)
                End Try


            End Set
        End Property


        Public Function GetSchema() As Global.System.Xml.Schema.XmlSchema Implements IXmlSerializable.GetSchema
            Return Nothing
        End Function

        Public Sub ReadXml(reader As Global.System.Xml.XmlReader) Implements IXmlSerializable.ReadXml

        End Sub

        Public Sub WriteXml(writer As Global.System.Xml.XmlWriter) Implements IXmlSerializable.WriteXml
            'Element name
            'Namespace
            writer.WriteStartElement(
                "Properties",
                "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata"
            )
            ' Each child element takes the property key as its local name in the dataservices
            ' namespace, inside a Properties wrapper in the metadata namespace. If PropertiesArray
            ' is Nothing, the loop throws here.
            For Each p In Me.PropertiesArray
                writer.WriteElementString(p.Key, "http://schemas.microsoft.com/ado/2007/08/dataservices", p.Value)
            Next
            writer.WriteEndElement()
        End Sub
    End Class

    Public Class NavProperty
        Implements IXmlSerializable

        Public Property Key As String
        Public Property Value As String

        Public Function GetSchema() As Global.System.Xml.Schema.XmlSchema Implements IXmlSerializable.GetSchema
            Return Nothing
        End Function

        Public Sub ReadXml(reader As Global.System.Xml.XmlReader) Implements IXmlSerializable.ReadXml

        End Sub

        Public Sub WriteXml(writer As Global.System.Xml.XmlWriter) Implements IXmlSerializable.WriteXml
            ' Writes the key as the element name with the value as its text, in no namespace.
            writer.WriteElementString(Key, Value)
        End Sub
    End Class
End Namespace
