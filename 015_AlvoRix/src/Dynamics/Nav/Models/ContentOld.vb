' Keeps an attribute-driven shape for the same key/value data. XmlSerializer writes the list as a
' Properties element in the metadata namespace, and each NavProperty item supplies its own content
' through WriteXml.
Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models

    Public Class NavPropertyOld
        Public Property Key As String
        Public Property Value As String
    End Class


    Public Class NavPropertyCollectionOld
        <XmlArray(ElementName:="Properties", Namespace:="http://schemas.microsoft.com/ado/2007/08/dataservices/metadata")>
        <XmlArrayItem(GetType(NavProperty))>
        Public Property Properties As List(Of NavProperty)

        Public Sub New()
            ' Creating the list here lets the indexer work straight after construction.
            Me.Properties = New List(Of NavProperty)
        End Sub

        Public Property Item(ByVal key As String) As String
            Get
                ' A missing key returns Nothing; a key held twice throws InvalidOperationException.
                Dim prop = Me.Properties.SingleOrDefault(Function(p) p.Key = key)
                If prop Is Nothing Then Return Nothing
                Return prop.Value
            End Get
            Set(value As String)
                Try
                    ' Adds a new entry for an unseen key and otherwise overwrites the one match. A
                    ' key held twice makes Single throw, and the setter rethrows that with the
                    ' value and key in the message.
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


    End Class

End Namespace
