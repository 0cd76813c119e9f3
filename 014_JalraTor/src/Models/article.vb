Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models

	''' <summary>
	''' Maps to the "article" table through the attribute; without it Entity Framework would look
	''' for a pluralised table name.
	''' </summary>
	<Table("article")> Public Class article
		''' <summary>
		''' Entity Framework takes a property named id as the key by convention. It is the only
		''' non-nullable value property here, so it is always read as a number.
		''' </summary>
		Public Property id As Int32
		Public Property str_no As String
		''' <summary>
		''' Nullable value types let a NULL column read as Nothing rather than as 0 or as
		''' DateTime.MinValue. String and Byte() properties already accept Nothing without this
		''' wrapper.
		''' </summary>
		Public Property int_no As Nullable(Of Int32)
		Public Property int_category As Nullable(Of Int32)
		Public Property str_name As String
		Public Property str_description As String
		Public Property str_comment As String
		Public Property int_unit As Nullable(Of Int32)
		Public Property dec_pricebuy As Nullable(Of Decimal)
		Public Property dec_price As Nullable(Of Decimal)
		Public Property str_badge As String
		Public Property int_producttype As Nullable(Of Int32)
		Public Property str_storageplace As String
		Public Property str_acquired As String
		Public Property str_acquirereference As String
		Public Property int_office As Nullable(Of Int32)
		Public Property time_created As Nullable(Of DateTime)
		Public Property time_modified As Nullable(Of DateTime)
		''' <summary>
		''' This is declared as a nullable number, so a row with NULL here reads as Nothing rather
		''' than 0, and code that checks it must handle both values.
		''' </summary>
		Public Property int_deleted As Nullable(Of Int32)
		Public Property str_deletereason As String
		Public Property str_serialno As String
		Public Property int_type As Nullable(Of Int32)
		Public Property int_flags As Nullable(Of Int32)
		Public Property dec_consumption As Nullable(Of Decimal)
		Public Property dec_latitude As Nullable(Of Decimal)
		Public Property dec_longitude As Nullable(Of Decimal)
		Public Property time_timestamp As Nullable(Of DateTime)
		Public Property dec_heading As Nullable(Of Decimal)
		Public Property dec_speed As Nullable(Of Decimal)
		Public Property time_received As Nullable(Of DateTime)
		Public Property dec_accuracy As Nullable(Of Int32)
		Public Property int_stocklabel As Nullable(Of Int32)
		Public Property dec_temperature As Nullable(Of Decimal)
		Public Property int_supplier As Nullable(Of Int32)
		''' <summary>
		''' The image bytes arrive with the rest of the row whenever an article entity is loaded.
		''' </summary>
		Public Property bin_image As Byte()
		Public Property str_image_contenttype As String
		Public Property str_voucher_account As String
		Public Property str_voucher_counteraccount As String
	End Class

End Namespace
