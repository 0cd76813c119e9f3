' Carries one imported price list entry as plain properties. The note allows up to 255 characters,
' and the number and name 50 each.
Imports System.ComponentModel.DataAnnotations

Public Class imported_pricelist
    Public Property id As Integer
    <StringLength(50)>
    Public Property str_no As String
    <StringLength(50)>
    Public Property str_name As String
    Public Property int_company As Nullable(Of Integer)
    Public Property int_nodelete As Nullable(Of Integer)
    Public Property guid_id As Nullable(Of Guid)
    <StringLength(255)>
    Public Property str_note As String
End Class
