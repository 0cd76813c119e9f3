' Holds one customer record as a flat set of auto-implemented, read-write properties, with no
' constructor logic, methods or validation, so whatever code fills an instance decides every
' value. String members default to Nothing. The Decimal, Integer, Boolean and Date members default
' to zero, False and Date.MinValue. With no access modifier the class is Friend, so only code in
' its own assembly can use it.
Namespace Dynamics.Nav.Models
Class NavCustomerListDto
    ''' <summary>
    ''' No is a String, so sorting or comparing keys follows text rules, not numeric ones: "10"
    ''' sorts before "9".
    ''' </summary>
    Public Property No As String
    Public Property Name As String
    Public Property Search_Name As String
    Public Property Name_2 As String
    Public Property Address As String
    Public Property Address_2 As String
    Public Property City As String
    Public Property Contact As String
    Public Property Phone_No As String
    Public Property Telex_No As String
    Public Property Our_Account_No As String
    Public Property Territory_Code As String
    Public Property Global_Dimension_1_Code As String
    Public Property Global_Dimension_2_Code As String
    Public Property Chain_Name As String
    ''' <summary>
    ''' Credit_Limit_LCY is a non-nullable Decimal, so an unset limit reads as 0 and cannot be told
    ''' apart from a limit that really is zero.
    ''' </summary>
    Public Property Credit_Limit_LCY As Decimal
    Public Property Customer_Posting_Group As String
    Public Property Currency_Code As String
    Public Property Customer_Price_Group As String
    Public Property Language_Code As String
    ''' <summary>
    ''' Statistics_Group and Priority are Integer, unlike the String code fields around them, so
    ''' they cannot hold a non-numeric value.
    ''' </summary>
    Public Property Statistics_Group As Integer
    Public Property Payment_Terms_Code As String
    Public Property Fin_Charge_Terms_Code As String
    Public Property Salesperson_Code As String
    Public Property Customer_Disc_Group As String
    Public Property Country_Region_Code As String
    ''' <summary>
    ''' Blocked is a String, not a Boolean, so it can carry more than two states, and nothing here
    ''' restricts which.
    ''' </summary>
    Public Property Blocked As String
    Public Property Bill_to_Customer_No As String
    Public Property Priority As Integer
    ''' <summary>
    ''' A non-nullable Date, so an absent value reads as Date.MinValue: test for that, not for
    ''' Nothing.
    ''' </summary>
    Public Property Last_Date_Modified As Date
    ''' <summary>
    ''' Where an amount appears both with and without the _LCY suffix, the two are independent
    ''' fields: the class neither derives one from the other nor checks that they agree.
    ''' </summary>
    Public Property Balance As Decimal
    Public Property Balance_LCY As Decimal
    Public Property Net_Change As Decimal
    Public Property Net_Change_LCY As Decimal
    Public Property Sales_LCY As Decimal
    Public Property Profit_LCY As Decimal
    Public Property Balance_Due As Decimal
    Public Property Balance_Due_LCY As Decimal
    Public Property Payments As Decimal
    Public Property Invoice_Amounts As Decimal
    Public Property Cr_Memo_Amounts As Decimal
    Public Property Finance_Charge_Memo_Amounts As Decimal
    Public Property Payments_LCY As Decimal
    Public Property Inv_Amounts_LCY As Decimal
    Public Property Cr_Memo_Amounts_LCY As Decimal
    Public Property Fin_Charge_Memo_Amounts_LCY As Decimal
    Public Property Application_Method As String
    Public Property VAT_Registration_No As String
    Public Property Gen_Bus_Posting_Group As String
    Public Property Post_Code As String
    Public Property E_Mail As String
    Public Property Home_Page As String
    Public Property Reminder_Terms_Code As String
    Public Property Reminder_Amounts As Decimal
    Public Property Reminder_Amounts_LCY As Decimal
    Public Property VAT_Bus_Posting_Group As String
    Public Property Refunds As Decimal
    Public Property Refunds_LCY As Decimal
    Public Property Outstanding_Invoices_LCY As Decimal
    Public Property Outstanding_Invoices As Decimal
    ''' <summary>
    ''' These counts are Integer and start at 0, the same value a record with no documents would
    ''' have.
    ''' </summary>
    Public Property No_of_Invoices As Integer
    Public Property No_of_Credit_Memos As Integer
    Public Property No_of_Pstd_Invoices As Integer
    Public Property No_of_Pstd_Credit_Memos As Integer
    Public Property E_Invoice As Boolean
    Public Property Customer_Category As String
    Public Property E_mail_on_Invoice As String
    Public Property Price_List As String
    Public Property Invoice_Type As String
    Public Property Customer_ID As String
    Public Property Adresse_ID As String
    Public Property Factoring As Boolean
    Public Property In4mo_Invoice As Boolean
    Public Property Customer_Chain As String
    Public Property Chain_Classification As String
    Public Property Sales_Invoice_Operator As String
    Public Property E2B_Adress As String
    Public Property Customer_Survey_Netigate As Boolean
    Public Property Kundeprofilnavn As String
    Public Property Inkasso_Privat_Kunde As Boolean
    Public Property E_Invoice_No As String
    Public Property D_x0026_B_Rating As String
    Public Property D_x0026_B_Rating_Description As String
    Public Property D_x0026_B_Last_Updated As Date
    Public Property D_x0026_B_No_of_Defaults As Integer
    ''' <summary>
    ''' Integer here, while Credit_Limit_LCY is Decimal: CInt(1500.5) stores 1500, because VB rounds
    ''' a half to the nearest even number.
    ''' </summary>
    Public Property D_x0026_B_Limit As Integer
    Public Property D_x0026_B_Duns_No As String
    Public Property D_x0026_B_Branch As Boolean
    Public Property D_x0026_B_Topmost_Company As String
    Public Property D_x0026_B_Parent_Company As String
    Public Property D_x0026_B_Monitoring_Profile_Code As String
    Public Property D_x0026_B_Monitoring_Updated As Date
    Public Property D_x0026_B_Internal_Reference As String
    Public Property D_x0026_B_Social_Security_No As String
    Public Property D_x0026_B_No_of_Score_Profiles As Integer
    Public Property Inkasso_kunde As Boolean
    Public Property Inkasso_kunde_VIP As Boolean
    Public Property Privat_kunde As Boolean
    Public Property OverstyrLindorffRenteparameter As Boolean
    Public Property PIRenter As Decimal
    ''' <summary>
    ''' The four *_Filter members are plain strings with no parsing, so the class gives their
    ''' content no meaning.
    ''' </summary>
    Public Property Global_Dimension_1_Filter As String
    Public Property Global_Dimension_2_Filter As String
    Public Property Currency_Filter As String
    Public Property Date_Filter As String
    ''' <summary>
    ''' ETag is kept as an opaque string, and nothing in this class reads or compares it.
    ''' </summary>
    Public Property ETag As String
End Class
End Namespace
