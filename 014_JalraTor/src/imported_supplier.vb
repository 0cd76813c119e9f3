' Holds one imported supplier record as plain auto-properties without logic. The StringLength
' attributes give per-field maximum lengths, from 6 up to 255 characters, for DataAnnotations
' validation. Integer and date fields are Nullable, so an absent value is Nothing rather than 0.
Imports System.ComponentModel.DataAnnotations

Public Class imported_supplier
    Public Property id() As Integer
    Public Property int_company() As Nullable(Of Integer)
    <StringLength(14)>
    Public Property str_organisation_number() As String
    <StringLength(34)>
    Public Property str_bgiro() As String
    <StringLength(13)>
    Public Property str_pgiro() As String
    ''' <summary>
    ''' Both telephone fields allow 255 characters, well above the limits on the other contact
    ''' fields.
    ''' </summary>
    <StringLength(255)>
    Public Property str_telephone() As String
    <StringLength(255)>
    Public Property str_telephone2() As String
    <StringLength(16)>
    Public Property str_number() As String
    <StringLength(50)>
    Public Property str_name() As String
    <StringLength(20)>
    Public Property str_our_customer_number() As String
    ''' <summary>
    ''' These timestamps are real Nullable Dates, unlike the 20-character text dates in
    ''' imported_project.
    ''' </summary>
    Public Property time_created() As Nullable(Of Date)
    Public Property time_modified() As Nullable(Of Date)
    <StringLength(35)>
    Public Property str_mailing_address() As String
    <StringLength(12)>
    Public Property str_zipcode() As String
    <StringLength(24)>
    Public Property str_city() As String
    <StringLength(8)>
    Public Property str_code_of_terms_of_payment() As String
    ''' <summary>
    ''' int_ocr_supplier, int_nodelete and int_inactive are nullable integers, so Nothing must be
    ''' handled apart from 0.
    ''' </summary>
    Public Property int_ocr_supplier() As Nullable(Of Integer)
    <StringLength(160)>
    Public Property str_document() As String
    <StringLength(35)>
    Public Property str_mailing_address2() As String
    <StringLength(160)>
    Public Property str_www() As String
    <StringLength(70)>
    Public Property str_email() As String
    <StringLength(6)>
    Public Property str_preacct() As String
    Public Property int_nodelete() As Nullable(Of Integer)
    <StringLength(50)>
    Public Property str_termsofpayment() As String
    Public Property int_inactive() As Nullable(Of Integer)
    Public Property guid_id() As Nullable(Of Guid)
End Class
