' Data classes for DeDu tasks, shaped for System.Xml.Serialization, with DeDuTask written under
' the root element Task. DeDuTask holds the smaller classes by reference, and each of them has a
' DestinationId. Its ShouldSerialize methods follow the XmlSerializer naming convention, so
' optional members that are unset are left out of the written XML.
Imports System.Xml.Serialization

Namespace DeDu.Models

    <XmlRoot("Task")>
    Public Class DeDuTask
        Public Property OrderNumber As Integer
        Public Property Description As String
        Public Property Placement As String
        Public Property Longitude As Double?
        Public Property Latitude As Double?
        Public Property UseKey As Integer?
        Public Property SendTaskMail As Integer?
        Public Property CommentType As String
        Public Property Comment As String
        Public Property ReportedBy As User
        Public Property StructureBuilding As [Structure]

        Public Property SpatiSystem As SpatiSystem

        Public Property Space As Space

        Public Property Element As Element

        Public Property Profession As Profession
        Public Property TaskType As TaskType
        Public Property TaskSource As TaskSource
        Public Property TaskCategory As TaskCategory
        Public Property TaskSubCategory As TaskSubCategory
        Public Property TaskPriority As TaskPriority
        Public Property [Structure] As [Structure]

        ''' <summary>
        ''' XmlSerializer calls ShouldSerializeX before it writes property X, and False leaves the
        ''' element out. A null sub-category therefore writes no TaskSubCategory element.
        ''' </summary>
        Public Function ShouldSerializeTaskSubCategory() As Boolean
            Return Me.TaskSubCategory IsNot Nothing
        End Function

        Public Function ShouldSerializeTaskPriority() As Boolean
            Return Me.TaskPriority IsNot Nothing
        End Function

        ''' <summary>
        ''' OrderNumber is a plain Integer, so 0 means unset: 0 is left out, while 5 is written as
        ''' an OrderNumber element.
        ''' </summary>
        Public Function ShouldSerializeOrderNumber() As Boolean
            Return Me.OrderNumber <> 0
        End Function

        Public Function ShouldSerializeLongitude() As Boolean
            Return Me.Longitude.HasValue
        End Function

        Public Function ShouldSerializeLatitude() As Boolean
            Return Me.Latitude.HasValue
        End Function

        Public Function ShouldSerializeSendTaskMail() As Boolean
            Return Me.SendTaskMail.HasValue
        End Function

        Public Function ShouldSerializeUseKey() As Boolean
            Return Me.UseKey.HasValue
        End Function

        Public Function ShouldSerializeStructure() As Boolean
            Return Me.[Structure] IsNot Nothing
        End Function


    End Class

    ''' <summary>
    ''' The brackets let the reserved word Structure serve as a class name, and it needs the same
    ''' escaping wherever it is referred to.
    ''' </summary>
    Public Class [Structure]
        Public Property DestinationId As Integer
    End Class


    Public Class SpatiSystem
        Public Property DestinationId As Integer
        Public Property Name As String

    End Class

    Public Class Space
        Public Property DestinationId As Integer
        Public Property Name As String
    End Class


    Public Class Element
        Public Property DestinationId As Integer
        Public Property Name As String
    End Class


    Public Class SessionKey
        Public Property Value As String
    End Class

    Public Class Version
        Property Value As String
    End Class

End Namespace
