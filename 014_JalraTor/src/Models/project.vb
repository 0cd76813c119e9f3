' Entity class that maps one row of the "project" table, read and written through Entity Framework
' style data annotations. Each property is one column. Nullable value types let a column hold no
' value. StringLength caps both validation and the text column size.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models

	''' <summary>
	''' The Table attribute fixes the table name, so renaming the class does not change the mapped
	''' table.
	''' </summary>
	<Table("project")> Public Class project

		''' <summary>
		''' The only non-nullable column. Every other number or date here may be Nothing.
		''' </summary>
		Public Property id As Int32
		Public Property int_project0 As Nullable(Of Int32)
		Public Property int_project1 As Nullable(Of Int32)
		Public Property int_project2 As Nullable(Of Int32)
		Public Property int_company As Nullable(Of Int32)
		Public Property int_custom1 As Nullable(Of Int32)
		''' <summary>
		''' A string longer than its StringLength fails validation, for example 256 characters
		''' against the limit of 255.
		''' </summary>
		<StringLength(255)>
		Public Property str_workingsite As String
		<StringLength(50)>
		Public Property str_assigner As String
		<StringLength(1500)>
		Public Property str_comment As String
		<StringLength(50)>
		Public Property str_invoiceno As String
		Public Property int_status As Nullable(Of Int32)
		Public Property time_start As Nullable(Of DateTime)
		''' <summary>
		''' Stored as text of at most 20 characters rather than as a DateTime like time_start, so
		''' any comparison between the two needs a conversion first.
		''' </summary>
		<StringLength(20)>
		Public Property time_end As String
		Public Property time_created As Nullable(Of DateTime)
		Public Property time_modified As Nullable(Of DateTime)
		<StringLength(13)>
		Public Property str_corporateno As String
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
		''' Has no StringLength, so validation puts no upper limit on its length; the same holds for
		''' str_freetextsearch and str_xmlcode.
		''' </summary>
		Public Property str_notes As String
		Public Property int_debitmethod As Nullable(Of Int32)
		Public Property int_price As Nullable(Of Int32)
		<StringLength(50)>
		Public Property str_pricelist As String
		<StringLength(260)>
		Public Property str_invoicetext As String
		<StringLength(200)>
		Public Property str_buyername As String
		<StringLength(50)>
		Public Property str_buyerphone As String
		Public Property int_office As Nullable(Of Int32)
		<StringLength(50)>
		Public Property str_city As String
		Public Property int_manager As Nullable(Of Int32)
		<StringLength(50)>
		Public Property str_buyeremail As String
		Public Property str_freetextsearch As String
		Public Property dec_latitude As Nullable(Of Decimal)
		Public Property dec_longitude As Nullable(Of Decimal)
		Public Property time_timestamp As Nullable(Of DateTime)
		Public Property dec_heading As Nullable(Of Decimal)
		Public Property dec_speed As Nullable(Of Decimal)
		Public Property time_received As Nullable(Of DateTime)
		''' <summary>
		''' Despite its dec_ prefix, this column holds an Int32.
		''' </summary>
		Public Property dec_accuracy As Nullable(Of Int32)
		''' <summary>
		''' Holds a Decimal despite its int_ prefix, so fractional percentages fit.
		''' </summary>
		Public Property int_supplierinvoicechargepercent As Nullable(Of Decimal)
		Public Property int_maxsupplierinvoicecharge As Nullable(Of Int32)
		Public Property str_xmlcode As String
		Public Property dec_temperature As Nullable(Of Decimal)

	End Class

End Namespace
