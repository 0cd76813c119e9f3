' Holds one sales invoice header as a flat set of auto-implemented properties with no logic or
' validation, so it only carries values that other code fills and reads; being Friend, it is
' visible only inside its own assembly.
Namespace Dynamics.Nav.Models
Friend Class SalesInvoiceHeader
    ''' <summary>
    ''' String properties start as Nothing, not as an empty string, until they are assigned, so
    ''' readers should check for Nothing before calling string methods on them.
    ''' </summary>
    Public Property No As String

	Public Property Sell_to_Customer_No As String

	''' <summary>
	''' Date is a value type, so a date that is never set stays at its default of midnight on 1
	''' January of year 1 rather than Nothing, and that value looks the same as a real assignment of
	''' it.
	''' </summary>
	Public Property Due_Date As Date

	Public Property Bill_to_Customer_No As String

	Public Property Bill_to_Name As String

	Public Property Bill_to_Name_2 As String

	Public Property Bill_to_Address As String

	Public Property Bill_to_Address_2 As String

	Public Property Bill_to_City As String

	Public Property Bill_to_Contact As String

	Public Property Your_Reference As String

	Public Property Ship_to_Code As String

	Public Property Ship_to_Name As String

	Public Property Ship_to_Name_2 As String

	Public Property Ship_to_Address As String

	Public Property Ship_to_Address_2 As String

	Public Property Ship_to_City As String

	Public Property Ship_to_Contact As String

	Public Property Posting_Date As Date

	Public Property Posting_Description As String

	Public Property Payment_Terms_Code As String

	Public Property Shortcut_Dimension_1_Code As String

	Public Property Shortcut_Dimension_2_Code As String

	Public Property Customer_Posting_Group As String

	Public Property Currency_Code As String

	''' <summary>
	''' Decimal members default to zero when never assigned, so a zero here looks the same as an
	''' unset value.
	''' </summary>
	Public Property Currency_Factor As Decimal
	Public Property Customer_Price_Group As String

	Public Property Language_Code As String

	Public Property Salesperson_Code As String

	''' <summary>
	''' Comment is a Boolean flag rather than text, and it defaults to False.
	''' </summary>
	Public Property Comment As Boolean
	Public Property No_Printed As Integer
	''' <summary>
	''' On_Hold is typed as a String, unlike Boolean flags such as Factoring, so it holds whatever
	''' text is assigned.
	''' </summary>
	Public Property On_Hold As String

	Public Property Amount As Decimal

	Public Property Amount_Including_VAT As Decimal

	Public Property VAT_Registration_No As String

	Public Property Reason_Code As String

	Public Property Gen_Bus_Posting_Group As String

	Public Property Sell_to_Customer_Name As String

	Public Property Sell_to_Customer_Name_2 As String

	Public Property Sell_to_Address As String

	Public Property Sell_to_Address_2 As String

	Public Property Sell_to_City As String

	Public Property Sell_to_Contact As String

	Public Property Bill_to_Post_Code As String

	Public Property Bill_to_County As String

	Public Property Bill_to_Country_Region_Code As String

	Public Property Sell_to_Post_Code As String

	Public Property Sell_to_County As String

	Public Property Sell_to_Country_Region_Code As String

	Public Property Ship_to_Post_Code As String

	Public Property Ship_to_County As String

	Public Property Ship_to_Country_Region_Code As String

	Public Property Document_Date As Date

	Public Property External_Document_No As String

	Public Property User_ID As String

	Public Property VAT_Bus_Posting_Group As String

	''' <summary>
	''' Dimension_Set_ID is an Integer and reads as zero when it is unset.
	''' </summary>
	Public Property Dimension_Set_ID As Integer

	Public Property Sell_to_Contact_No As String

	Public Property Bill_to_Contact_No As String

	Public Property GLN_No As String

	Public Property Account_Code As String

	Public Property E_Invoice_Created As Boolean

	Public Property E_Invoice As Boolean

	Public Property Factoring As Boolean

	Public Property In4mo_Invoice As Boolean

	Public Property Fixed_Amount_Invoice As Boolean

	Public Property Invoice_Receiver As String

	Public Property Invoice_Copy As Boolean

	Public Property Invoice_Copy_Receiver As String

	Public Property Invoice_Type As String

	Public Property Invoice_Copy_Type As String

	Public Property Project_No As String

	Public Property Main_Project_No As String

	Public Property Project_Manager_Code As String

	''' <summary>
	''' ETag is stored as a plain string, and nothing in this class reads or compares it.
	''' </summary>
	Public Property ETag As String

End Class

End Namespace
