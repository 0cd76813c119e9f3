' Plain data class for an imported account record; all members are auto-implemented properties,
' and only id is non-nullable, so it defaults to 0.
Imports System.ComponentModel.DataAnnotations

Public Class imported_account

    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    ''' <summary>
    ''' StringLength(6) caps str_number at six characters only when validation runs, not on
    ''' assignment.
    ''' </summary>
    <StringLength(6)>
    Public Property str_number As String
    <StringLength(59)>
    Public Property str_text As String
    Public Property time_created As Nullable(Of DateTime)
    Public Property time_modified As Nullable(Of DateTime)
    Public Property int_projectallowed As Nullable(Of Integer)
    Public Property int_profitcentreallowed As Nullable(Of Integer)
    Public Property int_nodelete As Nullable(Of Integer)
    Public Property guid_id As Nullable(Of Guid)
    Public Property int_inactive As Nullable(Of Integer)

End Class
