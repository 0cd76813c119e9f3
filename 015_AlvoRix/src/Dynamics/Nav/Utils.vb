' Deserializes an in-memory XML document into an object of the type T that the caller names, using
' XmlSerializer.
Imports System.Xml

Namespace Dynamics.Nav
Public Class Utils

    Public Shared Function CreateSyncData(Of T)(ByVal syncDataXml As XDocument) As T
        Dim syncData As T

        ' If deserialization throws, the exception propagates to the caller.
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(T))
        Dim reader As XmlReader = syncDataXml.CreateReader()
        ' Deserialize returns Object, so this assignment converts it to T implicitly without an
        ' explicit cast.
        syncData = serializer.Deserialize(reader)

        Return syncData

    End Function


End Class
End Namespace
