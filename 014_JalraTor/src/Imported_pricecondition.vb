' Carries one imported price condition as plain properties. Discount and price are separate
' nullable decimals, so either can be absent on its own. The text fields have StringLength caps
' that are checked only by validation.
Imports System.ComponentModel.DataAnnotations

Public Class imported_pricecondition
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    <StringLength(20)>
    Public Property str_pricelist As String
    <StringLength(20)>
    Public Property str_pricelist_base As String
    <StringLength(20)>
    Public Property str_no As String
    Public Property dec_discount As Nullable(Of Decimal)
    Public Property dec_price As Nullable(Of Decimal)
    <StringLength(50)>
    Public Property str_customer_no As String
    Public Property int_category As Nullable(Of Integer)
End Class
