' Carries one imported invoice record as plain properties with no behaviour of its own. Most
' values are nullable, so a missing source field stays Nothing rather than becoming zero. The
' StringLength caps apply only when data-annotation validation runs; assigning a longer string
' does not fail by itself.
Imports System.ComponentModel.DataAnnotations

Public Class imported_invoice
    Public Property int_documentno As Nullable(Of Integer)
    Public Property int_company As Nullable(Of Integer)
    <StringLength(20)>
    Public Property time_invoicedate As String
    <StringLength(50)>
    Public Property str_customername As String
    <StringLength(10)>
    Public Property str_invoicetype As String
    Public Property dec_sum As Nullable(Of Decimal)
    <StringLength(20)>
    Public Property time_paid As String
    Public Property int_project0 As Nullable(Of Integer)
    Public Property int_project1 As Nullable(Of Integer)
    Public Property int_project2 As Nullable(Of Integer)
    Public Property str_project As String
    Public Property int_nodelete As Nullable(Of Integer)
    <StringLength(50)>
    Public Property str_due_date As String
    Public Property int_canceled As Nullable(Of Integer)
    ''' <summary>
    ''' Not nullable, so it reads 0 until set.
    ''' </summary>
    Public Property id As Integer
    Public Property guid_id As Nullable(Of Guid)
    Public Property dec_total As Nullable(Of Decimal)
    Public Property dec_invoice_total As Nullable(Of Decimal)
End Class
