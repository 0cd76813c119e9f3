' Carries one invoice header's values as settable properties with no logic, validation or
' behaviour, so any code can fill and read it freely. Until assigned, text fields hold Nothing,
' the three dates hold the minimum Date value, and the amounts, currency factor and two Integer
' fields hold zero.
Namespace Dynamics.Nav.Models
''' <summary>
''' Declared without an access modifier, so it is Friend and usable only inside its own assembly.
''' </summary>
Class PurchaseInvoiceHeader
    Public Property No As String
    Public Property Buy_from_Vendor_No As String
    Public Property Pay_to_Vendor_No As String
    Public Property Pay_to_Name As String
    Public Property Pay_to_Name_2 As String
    Public Property Pay_to_Address As String
    Public Property Pay_to_Address_2 As String
    Public Property Pay_to_City As String
    Public Property Pay_to_Contact As String
    Public Property Your_Reference As String
    ''' <summary>
    ''' Date is a value type, so an unset date cannot be told apart from a real 1 January of year 1.
    ''' </summary>
    Public Property Posting_Date As Date
    Public Property Posting_Description As String
    Public Property Payment_Terms_Code As String
    Public Property Due_Date As Date
    Public Property Shortcut_Dimension_1_Code As String
    Public Property Shortcut_Dimension_2_Code As String
    Public Property Vendor_Posting_Group As String
    Public Property Currency_Code As String
    Public Property Currency_Factor As Decimal
    Public Property Language_Code As String
    Public Property Purchaser_Code As String
    ''' <summary>
    ''' Holds only True or False rather than text, and defaults to False.
    ''' </summary>
    Public Property Comment As Boolean
    Public Property On_Hold As String
    Public Property Amount As Decimal
    Public Property Amount_Including_VAT As Decimal
    Public Property Vendor_Invoice_No As String
    Public Property VAT_Registration_No As String
    Public Property Reason_Code As String
    Public Property Gen_Bus_Posting_Group As String
    Public Property Buy_from_Vendor_Name As String
    Public Property Buy_from_Vendor_Name_2 As String
    Public Property Buy_from_Address As String
    Public Property Buy_from_Address_2 As String
    Public Property Buy_from_City As String
    Public Property Buy_from_Contact As String
    Public Property Pay_to_Post_Code As String
    Public Property Buy_from_Post_Code As String
    Public Property Document_Date As Date
    Public Property User_ID As String
    Public Property Source_Code As String
    Public Property VAT_Bus_Posting_Group As String
    Public Property Dimension_Set_ID As Integer
    Public Property Compello_Transaction_No As Integer
    Public Property Project_No As String
    Public Property KID As String

    Public Property ETag As String

End Class
End Namespace
