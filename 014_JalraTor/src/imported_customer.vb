' Holds one imported customer record as a flat set of properties. Text fields carry
' DataAnnotations StringLength maximums that validation checks and Entity Framework can use as
' column sizes. Integer and date fields are Nullable, so an absent value stays Nothing instead of
' becoming zero.
Imports System.ComponentModel.DataAnnotations

Partial Public Class imported_customer
    ''' <summary>
    ''' id is the only non-nullable number here, so it reads 0 until it is assigned.
    ''' </summary>
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    <StringLength(50)>
    Public Property str_no As String
    ''' <summary>
    ''' The 15-character limit is much tighter than the 50 used for the other identifier fields. A
    ''' 16-character value fails validation.
    ''' </summary>
    <StringLength(15)>
    Public Property str_corporateno As String
    <StringLength(50)>
    Public Property str_assigner As String
    <StringLength(100)>
    Public Property str_invoice_name As String
    <StringLength(50)>
    Public Property str_invoice_address1 As String
    <StringLength(50)>
    Public Property str_invoice_address2 As String
    <StringLength(20)>
    Public Property str_invoice_postcode As String
    <StringLength(50)>
    Public Property str_invoice_city As String
    <StringLength(50)>
    Public Property str_invoice_phone As String
    ''' <summary>
    ''' str_pricelist allows 50 characters here, while imported_discount limits its own
    ''' str_pricelist to 8.
    ''' </summary>
    <StringLength(50)>
    Public Property str_pricelist As String
    <StringLength(50)>
    Public Property str_invoice_mobile As String
    <StringLength(50)>
    Public Property str_invoice_fax As String
    <StringLength(80)>
    Public Property str_invoice_email As String
    ''' <summary>
    ''' At 800 characters, this is the widest limit in the class. The ceiling is the maximum length;
    ''' a shorter or empty value passes.
    ''' </summary>
    <StringLength(800)>
    Public Property str_comment As String
    Public Property time_created As Nullable(Of Date)
    Public Property time_modified As Nullable(Of Date)
    ''' <summary>
    ''' Flags such as this, int_nodelete, int_einvoice_enabled and int_inactive are nullable
    ''' integers, so a caller must handle Nothing separately from any numeric value.
    ''' </summary>
    Public Property int_buildservice As Nullable(Of Integer)
    <StringLength(16)>
    Public Property str_discount_agreement As String
    Public Property int_nodelete As Nullable(Of Integer)
    <StringLength(50)>
    Public Property str_paycond As String
    <StringLength(50)>
    Public Property str_vatno As String
    Public Property int_einvoice_enabled As Nullable(Of Integer)
    Public Property int_inactive As Nullable(Of Integer)
    Public Property guid_id As Nullable(Of Guid)
    <StringLength(35)>
    Public Property str_electronic_reference As String
    ''' <summary>
    ''' The 4-character cap matches the currency code width.
    ''' </summary>
    <StringLength(4)>
    Public Property str_customer_category As String
    <StringLength(255)>
    Public Property str_bookkeeping_template As String
End Class
