' Carries one imported payment row as plain properties. Amount, numbers and date may each be
' Nothing, and the date is text capped at 20 characters, which is checked only by validation.
Imports System.ComponentModel.DataAnnotations

Public Class imported_invoice_payment
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    Public Property dec_sum As Nullable(Of Decimal)
    Public Property int_documentno As Nullable(Of Integer)
    <StringLength(20)>
    Public Property time_payment_date As String
    Public Property int_nodelete As Nullable(Of Integer)
    Public Property int_rownum As Nullable(Of Integer)
    Public Property int_reference As Nullable(Of Integer)
End Class
