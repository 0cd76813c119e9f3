' Plain data class for an imported article record; dec_pricebuy is a nullable Decimal, so a
' missing price stays Nothing instead of 0.
Imports System.ComponentModel.DataAnnotations

Public Class imported_article

    Public Property id As Integer
    <StringLength(16)>
    Public Property str_no As String
    Public Property dec_pricebuy As Nullable(Of Decimal)
    <StringLength(255)>
    Public Property str_name As String
    Public Property int_company As Nullable(Of Integer)
    Public Property int_nodelete As Nullable(Of Integer)
    Public Property guid_id As Nullable(Of Guid)

End Class
