' Defines a plain data class mapped to a table named workorder, holding one row's fields with no
' behavior of its own. Nullable value types let every numeric and date column except id stay
' empty, and StringLength attributes cap text lengths for DataAnnotations validation and for
' schema mapping where a framework reads them. The class has no methods, so other code reads and
' writes its properties directly.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models
    ''' <summary>
    ''' The Table attribute fixes the table name as workorder, so renaming the class does not change
    ''' the mapping.
    ''' </summary>
    <Table("workorder")>
    Public Class workorder
        ''' <summary>
        ''' id is the only non-nullable number here, so it always holds a value, zero when unset.
        ''' </summary>
        Public Property id As Integer

        ''' <summary>
        ''' The three numbered project fields are separate nullable integers, and the class does not
        ''' relate them to each other.
        ''' </summary>
        Public Property int_project0 As Integer?

        Public Property int_project1 As Integer?

        Public Property int_project2 As Integer?

        Public Property int_company As Integer?

        Public Property int_custom4 As Integer?

        <StringLength(255)>
        Public Property str_workingsite As String

        <StringLength(4000)>
        Public Property str_comment As String

        Public Property int_status As Integer?

        Public Property time_start As DateTime?

        ''' <summary>
        ''' time_end is held as text of at most 20 characters rather than as a DateTime? like
        ''' time_start, so callers must parse it themselves.
        ''' </summary>
        <StringLength(20)>
        Public Property time_end As String

        Public Property time_created As DateTime?

        Public Property time_modified As DateTime?

        <StringLength(13)>
        Public Property str_corporateno As String

        <StringLength(50)>
        Public Property str_assigner As String

        <StringLength(50)>
        Public Property str_invoicemarking As String

        <StringLength(50)>
        Public Property str_invoice_name As String

        <StringLength(50)>
        Public Property str_invoice_address1 As String

        <StringLength(50)>
        Public Property str_invoice_address2 As String

        <StringLength(10)>
        Public Property str_invoice_postcode As String

        <StringLength(50)>
        Public Property str_invoice_city As String

        <StringLength(50)>
        Public Property str_invoice_phone As String

        <StringLength(50)>
        Public Property str_invoice_mobile As String

        <StringLength(50)>
        Public Property str_invoice_fax As String

        <StringLength(50)>
        Public Property str_invoice_email As String

        <StringLength(50)>
        Public Property str_no As String

        ''' <summary>
        ''' str_description and str_external_reference carry no StringLength, so validation sets no
        ''' length limit on them.
        ''' </summary>
        Public Property str_description As String

        Public Property int_custom3 As Integer?

        Public Property int_custom2 As Integer?

        <StringLength(50)>
        Public Property str_contactperson As String

        <StringLength(50)>
        Public Property str_contactphone As String

        Public Property int_debitmethod As Integer?

        Public Property int_price As Integer?

        Public Property int_subcontent As Integer?

        Public Property int_ordertype As Integer?

        Public Property int_office As Integer?

        Public Property int_salesman As Integer?

        <StringLength(50)>
        Public Property str_pricelist As String

        <StringLength(50)>
        Public Property str_time As String

        <StringLength(200)>
        Public Property str_buyername As String

        <StringLength(50)>
        Public Property str_buyerphone As String

        <StringLength(50)>
        Public Property str_city As String

        Public Property int_flags As Integer?

        <StringLength(500)>
        Public Property str_ordermarking As String

        Public Property int_preinvoice As Integer?

        Public Property int_manager As Integer?

        <StringLength(50)>
        Public Property str_contactemail As String

        <StringLength(50)>
        Public Property str_buyeremail As String

        ''' <summary>
        ''' The position fields are each Decimal?, so any one of them can be absent independently of
        ''' the others.
        ''' </summary>
        Public Property dec_latitude As Decimal?

        Public Property dec_longitude As Decimal?

        Public Property time_timestamp As DateTime?

        Public Property dec_heading As Decimal?

        Public Property dec_speed As Decimal?

        Public Property time_received As DateTime?

        ''' <summary>
        ''' dec_accuracy is declared Integer? despite its prefix, so it cannot hold fractional
        ''' values.
        ''' </summary>
        Public Property dec_accuracy As Integer?

        Public Property int_custom1 As Integer?

        Public Property int_custom6 As Integer?

        Public Property int_splitreference As Integer?

        Public Property dec_temperature As Decimal?

        Public Property int_scheme_exists As Integer?

        Public Property str_external_reference As String
    End Class
End Namespace
