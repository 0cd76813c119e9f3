' Holds one imported salary code as plain properties; the code and description each allow up to
' 225 characters, and the other fields are nullable.
Imports System.ComponentModel.DataAnnotations

Public Class imported_salarycode
    Public Property id() As Integer
    <StringLength(225)>
    Public Property str_code() As String
    <StringLength(225)>
    Public Property str_description() As String
    Public Property int_nodelete() As Nullable(Of Integer)
    Public Property int_regulartime() As Nullable(Of Integer)
    Public Property guid_id() As Nullable(Of Guid)

End Class
