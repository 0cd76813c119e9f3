' Holds optional Top and Skip counts and a filter string.
Namespace Dynamics.Nav.Actions
    Public Class PaginationInfo
        Public Property Top As Integer?
        Public Property Skip As Integer?
        Public Property Filters As String
    End Class
End Namespace
