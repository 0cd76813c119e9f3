' Holds one imported discount row. It keys article and customer numbers to three optional decimal
' amounts and a pricelist code.
Imports System.ComponentModel.DataAnnotations

Partial Public Class imported_discount
    <StringLength(20)>
    Public Property str_article_no As String
    <StringLength(50)>
    Public Property str_customer_no As String
    Public Property dec_price As Nullable(Of Decimal)
    Public Property dec_discount As Nullable(Of Decimal)
    Public Property dec_coverage As Nullable(Of Decimal)
    Public Property int_company As Nullable(Of Integer)
    Public Property int_nodelete As Nullable(Of Integer)
    ''' <summary>
    ''' id is listed after the data columns. It is still a plain Integer, so it defaults to 0.
    ''' </summary>
    Public Property id As Integer
    Public Property guid_id As Nullable(Of Guid)
    ''' <summary>
    ''' Eight characters pass validation here, and nine fail.
    ''' </summary>
    <StringLength(8)>
    Public Property str_pricelist As String
End Class
