Namespace Models

	''' <summary>
	''' One article price within an imported price list (str_pricelist + str_no).
	''' </summary>
	Public Class imported_price
		Public Property id As Int32
		Public Property str_pricelist As String
		Public Property str_no As String
		Public Property dec_price As Nullable(Of Decimal)
		Public Property int_company As Nullable(Of Int32)
		Public Property int_nodelete As Nullable(Of Int32)
		Public Property guid_id As Nullable(Of Guid)
	End Class

End Namespace
