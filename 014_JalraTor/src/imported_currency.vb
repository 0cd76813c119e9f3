' Holds one imported currency record as plain properties. Only str_code has a length rule: at most
' four characters under DataAnnotations validation, and Nothing passes.
Imports System.ComponentModel.DataAnnotations

Partial Public Class imported_currency
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    <StringLength(4)>
    Public Property str_code As String
    Public Property time_created As Nullable(Of Date)
    Public Property time_modified As Nullable(Of Date)
    Public Property int_nodelete As Nullable(Of Integer)
    Public Property guid_id As Nullable(Of Guid)

End Class
