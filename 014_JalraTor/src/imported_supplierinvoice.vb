' Holds one imported supplier invoice row as plain properties, with nullable numbers and amounts,
' and with dates kept as length-limited text.
Imports System.ComponentModel.DataAnnotations

Public Class imported_supplierinvoice
    ''' <summary>
    ''' There are three numbered project integers plus the str_project text, and nothing in this
    ''' class ties them together.
    ''' </summary>
    Public Property int_project0 As Nullable(Of Integer)
    Public Property int_project1 As Nullable(Of Integer)
    Public Property int_project2 As Nullable(Of Integer)
    Public Property str_project As String
    Public Property int_documentno As Nullable(Of Integer)
    Public Property int_company As Nullable(Of Integer)
    ''' <summary>
    ''' Despite its time_ prefix, this field is a string of at most 20 characters, and so is
    ''' time_paid.
    ''' </summary>
    <StringLength(20)>
    Public Property time_supplierinvoicedate As String
    <StringLength(50)>
    Public Property str_suppliername As String
    <StringLength(10)>
    Public Property str_supplierinvoicetype As String
    ''' <summary>
    ''' The amounts are Nullable Decimals, so a missing sum is Nothing, not 0, and any arithmetic
    ''' must handle that.
    ''' </summary>
    Public Property dec_sum As Nullable(Of Decimal)
    <StringLength(50)>
    Public Property str_supplierinvoiceno As String
    Public Property int_nodelete As Nullable(Of Integer)
    <StringLength(20)>
    Public Property time_paid As String
    Public Property id As Integer
    Public Property guid_id As Nullable(Of Guid)
    Public Property dec_total As Nullable(Of Decimal)
    Public Property dec_invoice_total As Nullable(Of Decimal)

End Class
