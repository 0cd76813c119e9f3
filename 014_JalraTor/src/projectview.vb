' Maps each row of the "projectview" table to a plain entity whose attributes describe the table's
' shape to Entity Framework. The class has no behavior, only properties that a data context fills
' and saves. Each row is identified by the pair id and time_latestinvoice, and the Column Order
' attributes fix the order of that pair. Nullable(Of ...) properties let database NULLs through as
' Nothing, and StringLength caps text length both for validation and for column size.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("projectview")>
Public Class projectview
    ''' <summary>
    ''' id is the first part of a two-column key; Entity Framework needs Column(Order) on every key
    ''' part to know the order of a composite key, and it cannot build the key without it.
    ''' </summary>
    <Key, Column(Order:=0)>
    Public Property id() As Int32
    Public Property int_project0() As Nullable(Of Int32)
    Public Property int_project1() As Nullable(Of Int32)
    Public Property int_project2() As Nullable(Of Int32)
    Public Property int_company() As Nullable(Of Int32)
    <StringLength(50)>
    Public Property str_jobtype() As String
    Public Property int_custom1() As Nullable(Of Int32)
    <StringLength(255)>
    Public Property str_workingsite() As String
    <StringLength(50)>
    Public Property str_assigner() As String
    <StringLength(1500)>
    Public Property str_comment() As String
    <StringLength(50)>
    Public Property str_invoiceno() As String
    Public Property int_status() As Nullable(Of Int32)
    Public Property time_start() As Nullable(Of DateTime)
    <StringLength(20)>
    Public Property time_end() As String
    Public Property time_created() As Nullable(Of DateTime)
    Public Property time_modified() As Nullable(Of DateTime)
    <StringLength(13)>
    Public Property str_corporateno() As String
    <StringLength(50)>
    Public Property str_invoicemarking() As String
    <StringLength(50)>
    Public Property str_invoice_name() As String
    <StringLength(50)>
    Public Property str_invoice_address1() As String
    <StringLength(50)>
    Public Property str_invoice_address2() As String
    <StringLength(10)>
    Public Property str_invoice_postcode() As String
    <StringLength(50)>
    Public Property str_invoice_city() As String
    <StringLength(50)>
    Public Property str_invoice_phone() As String
    <StringLength(50)>
    Public Property str_invoice_mobile() As String
    <StringLength(50)>
    Public Property str_invoice_fax() As String
    <StringLength(255)>
    Public Property str_invoice_email() As String
    <StringLength(50)>
    Public Property str_no() As String
    ''' <summary>
    ''' No StringLength is declared here, so no length cap is validated for notes, unlike most
    ''' neighboring text fields.
    ''' </summary>
    Public Property str_notes() As String
    Public Property int_debitmethod() As Nullable(Of Int32)
    Public Property int_price() As Nullable(Of Int32)
    <StringLength(50)>
    Public Property str_pricelist() As String
    <StringLength(260)>
    Public Property str_invoicetext() As String
    <StringLength(200)>
    Public Property str_buyername() As String
    <StringLength(50)>
    Public Property str_buyerphone() As String
    Public Property int_office() As Nullable(Of Int32)
    <StringLength(50)>
    Public Property str_city() As String
    <StringLength(102)>
    Public Property str_project() As String
    <StringLength(20)>
    Public Property time_lastinvoice() As String
    Public Property int_manager() As Nullable(Of Int32)
    <StringLength(50)>
    Public Property str_buyeremail() As String
    ''' <summary>
    ''' Second part of the key, so several rows may share one id as long as this text differs.
    ''' Because it is a key part, a row needs a value here to be saved.
    ''' </summary>
    <Key, Column(Order:=1), StringLength(20)>
    Public Property time_latestinvoice() As String
    ''' <summary>
    ''' Free-text search content with no declared length cap.
    ''' </summary>
    Public Property str_freetextsearch() As String
    Public Property dec_latitude() As Nullable(Of Decimal)
    Public Property dec_longitude() As Nullable(Of Decimal)
    Public Property time_timestamp() As Nullable(Of DateTime)
    Public Property dec_heading() As Nullable(Of Decimal)
    Public Property dec_speed() As Nullable(Of Decimal)
    Public Property time_received() As Nullable(Of DateTime)
    ''' <summary>
    ''' Typed Int32 despite its prefix, so fractional accuracy values are truncated or rejected
    ''' before storage.
    ''' </summary>
    Public Property dec_accuracy() As Nullable(Of Int32)
    ''' <summary>
    ''' Typed Decimal despite its prefix, so this percentage can carry fractions, such as 2.5.
    ''' </summary>
    Public Property int_supplierinvoicechargepercent() As Nullable(Of Decimal)
    Public Property int_maxsupplierinvoicecharge() As Nullable(Of Int32)
    ''' <summary>
    ''' XML content with no declared length cap.
    ''' </summary>
    Public Property str_xmlcode() As String
    Public Property time_status1() As Nullable(Of DateTime)
    Public Property time_status2() As Nullable(Of DateTime)
    Public Property time_status4() As Nullable(Of DateTime)
    Public Property time_status5() As Nullable(Of DateTime)
    Public Property time_status6() As Nullable(Of DateTime)
    Public Property int_custom2() As Nullable(Of Int32)
    Public Property int_custom3() As Nullable(Of Int32)
    Public Property int_custom4() As Nullable(Of Int32)
    Public Property int_custom5() As Nullable(Of Int32)
    Public Property int_custom6() As Nullable(Of Int32)
    Public Property int_custom7() As Nullable(Of Int32)
    Public Property int_custom8() As Nullable(Of Int32)
    Public Property int_custom9() As Nullable(Of Int32)
    ''' <summary>
    ''' Custom text slots 1 to 9 all share the same 255-character cap.
    ''' </summary>
    <StringLength(255)>
    Public Property str_customtext1() As String
    <StringLength(255)>
    Public Property str_customtext2() As String
    <StringLength(255)>
    Public Property str_customtext3() As String
    <StringLength(255)>
    Public Property str_customtext4() As String
    <StringLength(255)>
    Public Property str_customtext5() As String
    <StringLength(255)>
    Public Property str_customtext6() As String
    <StringLength(255)>
    Public Property str_customtext7() As String
    <StringLength(255)>
    Public Property str_customtext8() As String
    <StringLength(255)>
    Public Property str_customtext9() As String

End Class
