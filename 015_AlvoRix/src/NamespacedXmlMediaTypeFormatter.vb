Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Formatting
Imports System.Threading.Tasks
Imports System.Xml
Imports System.Xml.Serialization
''' <summary>
''' This is a fix for XML serializer that does not define namespaces
''' </summary>
Public Class NamespacedXmlMediaTypeFormatter
    Inherits XmlMediaTypeFormatter

    ''' <summary>
    ''' User defined set of namespaces that are used during serialization
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Namespaces As XmlSerializerNamespaces = New XmlSerializerNamespaces()

    ''' <summary>
    ''' Cache for XML Serializers. The Key is the type being serialized
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Serializers As New Dictionary(Of Type, XmlSerializer)()

    ''' <summary>
    ''' Override and pre-create Serializers in a thread-safe way
    ''' that handles multiple serializers for parallel requests
    ''' for the same type
    ''' </summary>
    Public Overrides Function WriteToStreamAsync(ByVal type As Type, ByVal value As Object, ByVal writeStream As System.IO.Stream, ByVal content As HttpContent, ByVal transportContext As System.Net.TransportContext) As Task

        ' thread safe XML serializer creation
        SyncLock Serializers
            ' Each type gets one serializer, reused afterwards, because building an XmlSerializer
            ' is costly.
            If Not Serializers.ContainsKey(type) Then
                Dim xs As New XmlSerializer(type)
                Serializers.Add(type, xs)
            End If
        End SyncLock

        ' The entry for this type already exists before the task starts, so the lookup below
        ' always finds it.
        Return Task.Factory.StartNew(
          Sub()

              Dim serializer As XmlSerializer

              SyncLock Serializers
                  ' The lock covers only the lookup; serialization runs outside it so parallel
                  ' requests do not wait on each other.
                  serializer = Serializers(type)
              End SyncLock

              ' Output is always UTF-8, whatever encoding the content headers name.
              Dim xtw As New XmlTextWriter(writeStream, System.Text.Encoding.UTF8)
              xtw.Namespaces = True
              ' The configured namespaces are declared with their chosen prefixes.
              serializer.Serialize(xtw, value, Me.Namespaces)

          End Sub)

    End Function
End Class
