Namespace DeDu.Models

    ''' <summary>
    ''' The person who reported the task. Unset members write no element.
    ''' </summary>
    Public Class User
        Public Property Name As String
        Public Property Phone As String
        Public Property Email As String
    End Class

    ''' <summary>
    ''' Each class wraps only an Id, so a reference is sent as a nested element with an Id child,
    ''' for example Profession with Id 3. The DeDu tests expect no element when the task leaves a
    ''' reference, such as TaskPriority, unset.
    ''' </summary>
    Public Class Profession
        Public Property Id As Integer
    End Class

    Public Class TaskType
        Public Property Id As Integer
    End Class

    Public Class TaskSource
        Public Property Id As Integer
    End Class

    Public Class TaskCategory
        Public Property Id As Integer
    End Class

    Public Class TaskSubCategory
        Public Property Id As Integer
    End Class

    Public Class TaskPriority
        Public Property Id As Integer
    End Class

End Namespace
