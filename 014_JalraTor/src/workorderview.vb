' Maps one row of the database object named workorderview onto a flat entity with one property per
' column and no behaviour of its own. Data moves only through the auto-properties: the data layer
' fills them when it reads rows and reads them when it writes. The DataAnnotations attributes
' carry every mapping rule here: the table name, a key the database does not generate, and the
' maximum lengths that validation checks on string columns.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
''' <summary>
''' Binds the class to the name workorderview instead of a name derived by convention, so renaming
''' the class leaves the mapping unchanged.
''' </summary>
<Table("workorderview")>
Public Class workorderview

    ''' <summary>
    ''' DatabaseGeneratedOption.None tells the mapper the database does not supply this value, so
    ''' code must set id before an insert. As a non-nullable Int32 it holds 0 until assigned, and
    ''' the property named id is taken as the key by convention.
    ''' </summary>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)> _
    Public Property id As Int32

    ''' <summary>
    ''' Integer columns use Nullable(Of Int32) so a database NULL stays Nothing instead of turning
    ''' into 0; check HasValue before reading Value.
    ''' </summary>
    Public Property int_project0 As Nullable(Of Int32)
    Public Property int_project1 As Nullable(Of Int32)
    Public Property int_project2 As Nullable(Of Int32)
    Public Property int_company As Nullable(Of Int32)
    Public Property int_custom4 As Nullable(Of Int32)
    ''' <summary>
    ''' StringLength sets the most characters validation accepts, so a 256-character value here
    ''' fails while 255 passes. Nothing passes, because StringLength does not check null.
    ''' </summary>
    <StringLength(255)> Public Property str_workingsite As String
    <StringLength(4000)> Public Property str_comment As String
    Public Property int_status As Nullable(Of Int32)
    Public Property time_start As Nullable(Of DateTime)
    ''' <summary>
    ''' Unlike time_start, which is a DateTime, this column is text of at most 20 characters, so
    ''' comparing or sorting it as a time needs parsing first.
    ''' </summary>
    <StringLength(20)> Public Property time_end As String
    Public Property time_created As Nullable(Of DateTime)
    Public Property time_modified As Nullable(Of DateTime)
    <StringLength(13)> Public Property str_corporateno As String
    <StringLength(50)> Public Property str_assigner As String
    <StringLength(50)> Public Property str_invoicemarking As String
    <StringLength(50)> Public Property str_invoice_name As String
    <StringLength(50)> Public Property str_invoice_address1 As String
    <StringLength(50)> Public Property str_invoice_address2 As String
    <StringLength(10)> Public Property str_invoice_postcode As String
    <StringLength(50)> Public Property str_invoice_city As String
    <StringLength(50)> Public Property str_invoice_phone As String
    <StringLength(50)> Public Property str_invoice_mobile As String
    <StringLength(50)> Public Property str_invoice_fax As String
    <StringLength(255)> Public Property str_invoice_email As String
    <StringLength(50)> Public Property str_no As String
    ''' <summary>
    ''' No StringLength is declared, so validation puts no upper limit on this length.
    ''' </summary>
    Public Property str_description As String
    Public Property int_custom3 As Nullable(Of Int32)
    Public Property int_custom2 As Nullable(Of Int32)
    <StringLength(50)> Public Property str_contactperson As String
    <StringLength(50)> Public Property str_contactphone As String
    Public Property int_debitmethod As Nullable(Of Int32)
    Public Property int_price As Nullable(Of Int32)
    Public Property int_subcontent As Nullable(Of Int32)
    Public Property int_ordertype As Nullable(Of Int32)
    Public Property int_office As Nullable(Of Int32)
    Public Property int_salesman As Nullable(Of Int32)
    <StringLength(50)> Public Property str_pricelist As String
    <StringLength(50)> Public Property str_time As String
    <StringLength(200)> Public Property str_buyername As String
    <StringLength(50)> Public Property str_buyerphone As String
    <StringLength(50)> Public Property str_city As String
    <StringLength(100)> Public Property str_customtext2 As String
    Public Property int_flags As Nullable(Of Int32)
    <StringLength(500)> Public Property str_ordermarking As String
    <StringLength(50)> Public Property str_customtext3 As String
    Public Property int_preinvoice As Nullable(Of Int32)
    <StringLength(102)> Public Property str_project As String
    <StringLength(20)> Public Property time_invoiced As String
    Public Property int_manager As Nullable(Of Int32)
    <StringLength(50)> Public Property str_contactemail As String
    <StringLength(50)> Public Property str_buyeremail As String
    ''' <summary>
    ''' Decimal? keeps a missing coordinate as Nothing, which stays distinct from 0.
    ''' </summary>
    Public Property dec_latitude As Nullable(Of Decimal)
    Public Property dec_longitude As Nullable(Of Decimal)

    Public Property time_timestamp As Nullable(Of DateTime)
    Public Property dec_heading As Nullable(Of Decimal)
    Public Property dec_speed As Nullable(Of Decimal)
    Public Property time_received As Nullable(Of DateTime)
    ''' <summary>
    ''' Typed Int32, so only whole numbers are held here.
    ''' </summary>
    Public Property dec_accuracy As Nullable(Of Int32)

    Public Property int_custom1 As Nullable(Of Int32)
    Public Property int_custom5 As Nullable(Of Int32)
    <StringLength(255)> Public Property str_customtext1 As String
    Public Property int_splitreference As Nullable(Of Int32)

    ''' <summary>
    ''' Both are short text columns: at most 7 characters here and 4 for str_year, so longer values
    ''' fail validation.
    ''' </summary>
    <StringLength(7)> Public Property time_yearmonth As String
    <StringLength(4)> Public Property str_year As String

    Public Property int_scheme_exists As Nullable(Of Int32)
    ''' <summary>
    ''' Like str_description, this column declares no StringLength, so validation accepts any
    ''' length.
    ''' </summary>
    Public Property str_xmlcode As String

    ''' <summary>
    ''' These _separate columns sit alongside the invoice and buyer fields above and mostly share
    ''' their limits. They are distinct columns, so setting one group leaves the other unchanged.
    ''' </summary>
    <StringLength(13)> Public Property str_corporateno_separate As String
    <StringLength(50)> Public Property str_assigner_separate As String
    <StringLength(50)> Public Property str_invoicemarking_separate As String
    <StringLength(50)> Public Property str_invoice_name_separate As String
    <StringLength(50)> Public Property str_invoice_address1_separate As String
    <StringLength(50)> Public Property str_invoice_address2_separate As String
    <StringLength(10)> Public Property str_invoice_postcode_separate As String
    <StringLength(50)> Public Property str_invoice_city_separate As String
    <StringLength(50)> Public Property str_invoice_phone_separate As String
    <StringLength(50)> Public Property str_invoice_mobile_separate As String
    <StringLength(50)> Public Property str_invoice_fax_separate As String
    <StringLength(50)> Public Property str_invoice_email_separate As String
    <StringLength(50)> Public Property str_no_separate As String
    <StringLength(50)> Public Property str_pricelist_separate As String
    <StringLength(200)> Public Property str_buyername_separate As String
    <StringLength(50)> Public Property str_buyerphone_separate As String
    <StringLength(50)> Public Property str_buyeremail_separate As String

    Public Property time_lasttimereport As Nullable(Of DateTime)

    ''' <summary>
    ''' One nullable DateTime for each of seven status slots, 0 to 6. Each stays Nothing while its
    ''' column is NULL.
    ''' </summary>
    Public Property time_status0 As Nullable(Of DateTime)
    Public Property time_status1 As Nullable(Of DateTime)
    Public Property time_status2 As Nullable(Of DateTime)
    Public Property time_status3 As Nullable(Of DateTime)
    Public Property time_status4 As Nullable(Of DateTime)
    Public Property time_status5 As Nullable(Of DateTime)
    Public Property time_status6 As Nullable(Of DateTime)

    <StringLength(255)> Public Property str_external_reference As String

    Public Property int_custom6 As Nullable(Of Int32)
    Public Property int_custom7 As Nullable(Of Int32)
    Public Property int_custom8 As Nullable(Of Int32)
    Public Property int_custom9 As Nullable(Of Int32)
    <StringLength(255)> Public Property str_customtext4 As String
    <StringLength(255)> Public Property str_customtext5 As String
    <StringLength(255)> Public Property str_customtext6 As String
    <StringLength(255)> Public Property str_customtext7 As String
    <StringLength(255)> Public Property str_customtext8 As String
    <StringLength(255)> Public Property str_customtext9 As String

    <StringLength(50)> Public Property str_assigner_actual As String

    ''' <summary>
    ''' These day counts are plain mapped columns. The class computes nothing, so their values come
    ''' only from the database or from code that sets them.
    ''' </summary>
    Public Property int_days_nyinkommen_pagaende As Nullable(Of Int32)
    Public Property int_days_nyinkommen_avslutad As Nullable(Of Int32)
    Public Property int_days_avslutad_fakturerad As Nullable(Of Int32)
    Public Property int_days_nyinkommen_fakturerad As Nullable(Of Int32)

    ''' <summary>
    ''' Each property here expects a matching column in workorderview, so adding or renaming one
    ''' without changing the database object makes reads fail.
    ''' </summary>
    Public Property int_days_lasttimereport_fakturerad As Nullable(Of Int32)

End Class
