' Entity classes map database rows for companies, EDI notes with their lines, and external sync
' records, using data annotations to set table names and string length limits. Rows refer to one
' another only through nullable integer columns such as int_company and int_edinote. There are no
' navigation properties, so any joining is done by matching those ids in queries. Nullable Date
' and Integer properties let the matching columns hold NULL.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' The Table attribute fixes the lowercase table name instead of leaving it to the framework's
''' naming convention.
''' </summary>
<Table("company")>
Public Class company
    'Propreties
    Public Property id As Integer
    ''' <summary>
    ''' StringLength caps the value at 50 characters for validation and can size the column when a
    ''' schema is generated.
    ''' </summary>
    <StringLength(50)>
    Public Property str_name As String
    <StringLength(255)>
    Public Property str_trashcustomerno As String
    Public Property time_created As Date?
    Public Property time_modified As Date?
    <StringLength(50)>
    Public Property str_companyname As String
    <StringLength(50)>
    Public Property str_address1 As String
    <StringLength(50)>
    Public Property str_address2 As String
    <StringLength(50)>
    Public Property str_phone As String
    <StringLength(50)>
    Public Property str_fax As String
    <StringLength(50)>
    Public Property str_web As String
    <StringLength(50)>
    Public Property str_email As String
    <StringLength(50)>
    Public Property str_plusgiro As String
    <StringLength(50)>
    Public Property str_bankgiro As String
    <StringLength(50)>
    Public Property str_corporateidno As String
    <StringLength(50)>
    Public Property str_vatno As String
    <StringLength(50)>
    Public Property str_logo As String
    <StringLength(50)>
    Public Property str_export_articleno_aconto As String
    <StringLength(50)>
    Public Property str_export_articleno_fastpris As String
    <StringLength(50)>
    Public Property str_export_articleno_contractor As String
    <StringLength(50)>
    Public Property str_export_articleno_supplierinvoice As String
    ''' <summary>
    ''' This nullable integer has no foreign key attribute, so nothing in this model checks that it
    ''' matches an existing id.
    ''' </summary>
    Public Property int_parent As Integer?
    <StringLength(50)>
    Public Property str_export_articleno_consumption As String
    <StringLength(255)>
    Public Property str_block_login_message As String
    <StringLength(50)>
    Public Property str_export_articleno_withoutarticleno As String
    ''' <summary>
    ''' With no StringLength attribute, the model puts no length limit on this text.
    ''' </summary>
    Public Property str_workorder_footer As String
    <StringLength(50)>
    Public Property str_export_articleno_servicecar As String
    <StringLength(255)>
    Public Property str_accrualaccounts As String
    <StringLength(255)>
    Public Property str_accrual_verification_series As String
End Class

<Table("edinote")>
Public Class edinote
    Public Property id As Integer
    Public Property int_company As Integer?
    <StringLength(255)>
    Public Property str_suppliername As String
    Public Property time_date As Date?
    <StringLength(255)>
    Public Property str_reference As String
    <StringLength(255)>
    Public Property str_ordermarking As String
    <StringLength(255)>
    Public Property str_ordernumber As String
    Public Property time_created As Date?
    Public Property int_status As Integer?
    Public Property int_supplier As Integer?
    Public Property int_workorder As Integer?
    ''' <summary>
    ''' The three project columns are separate, independent nullable values rather than a
    ''' collection.
    ''' </summary>
    Public Property int_project0 As Integer?
    Public Property int_project1 As Integer?
    Public Property int_project2 As Integer?
    Public Property int_preinvoice As Integer?
End Class

''' <summary>
''' There is no Table attribute here, unlike company and edinote, so this table's name comes from
''' the framework's conventions.
''' </summary>
Public Class edinote_line
    Public Property id As Integer
    ''' <summary>
    ''' This column is nullable, so a line can be stored without any edinote id.
    ''' </summary>
    Public Property int_edinote As Integer?
    <StringLength(255)>
    Public Property str_article_no As String
    <StringLength(255)>
    Public Property str_name As String
    Public Property dec_quantity As Decimal?
    Public Property dec_pricebuy As Decimal?
    <StringLength(10)>
    Public Property str_unit As String
    Public Property int_exclude As Integer?
    Public Property int_nocost As Integer?
    Public Property dec_discount As Decimal?
    Public Property int_summaryextra As Integer?
    Public Property dec_price As Decimal?
    Public Property dec_invoicequantity As Decimal?
    Public Property time_created As Date?
    Public Property time_modified As Date?
End Class

''' <summary>
''' external_sync also has no Table attribute and uses the framework's conventions for its table
''' name.
''' </summary>
Public Class external_sync
    Public Property id As Integer
    Public Property int_company As Integer?
    Public Property str_data As String
    Public Property int_objecttype As Integer?
    Public Property int_task As Integer?
    Public Property time_created As Date?
    <StringLength(50)>
    Public Property str_updateid As String
    Public Property int_salesman As Integer?
    ''' <summary>
    ''' Despite its int_ prefix, this property is a string of at most 10 characters.
    ''' </summary>
    <StringLength(10)>
    Public Property int_writebackid As String
    Public Property int_noretry As Integer?
    Public Property int_external_sync_config As Integer?
    Public Property int_attempts As Integer?
    ''' <summary>
    ''' Neither str_error nor str_debugdata has a length limit set in the model.
    ''' </summary>
    Public Property str_error As String
    Public Property time_executed As Date?
    Public Property time_completed As Date?
    Public Property str_debugdata As String
    Public Property int_readback As Integer?
End Class
