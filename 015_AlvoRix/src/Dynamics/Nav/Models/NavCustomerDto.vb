' Holds one customer record as a flat set of public read-write auto-properties, with no logic,
' validation or defaults of its own. Outside code sets and reads every value, and no property
' depends on another, so the order in which they are filled does not matter.
Namespace Dynamics.Nav.Models
''' <summary>
''' A new instance starts with every String as Nothing, every Boolean as False, every Integer and
''' Decimal as zero and every Date as Date.MinValue. A zero or False read back therefore cannot tell
''' an unset field from a real value.
''' </summary>
Public Class NavCustomerDto

    Public Property No As String
    Public Property Name As String
    Public Property Address As String
    Public Property Address_2 As String
    Public Property Post_Code As String
    Public Property City As String
    Public Property Country_Region_Code As String
    Public Property Phone_No As String
    Public Property Customer_Chain As String
    Public Property Chain_Classification As String
    Public Property BusinessArea As String
    Public Property Primary_Contact_No As String
    Public Property Contact As String
    Public Property Search_Name As String
    ''' <summary>
    ''' Decimal keeps money amounts without binary rounding, and an unset balance reads 0D, the same
    ''' as a genuine zero balance.
    ''' </summary>
    Public Property Balance_LCY As Decimal
    Public Property Salesperson_Code As String
    ''' <summary>
    ''' Blocked is a String, not a Boolean, so it can hold more than two states, and code testing it
    ''' must compare text.
    ''' </summary>
    Public Property Blocked As String
    Public Property E_Mail As String
    Public Property VAT_Registration_No As String
    ''' <summary>
    ''' Date is a value type, so this is never Nothing, and an absent date shows up as
    ''' Date.MinValue.
    ''' </summary>
    Public Property Last_Date_Modified As Date
    Public Property Customer_Category As String
    Public Property Relation_Quality As String
    Public Property Actual_Hour_Price As Decimal
    Public Property Yearly_income As Decimal
    Public Property Old_Customer_No As String
    Public Property Customer_ID As String
    Public Property Adresse_ID As String
    Public Property CRM_Account_ID As String
    Public Property E_mail_on_Invoice As String
    Public Property Payment_Terms_Code As String
    Public Property Export_to_Handyman As Boolean
    Public Property Price_List As String
    Public Property Fax_No As String
    Public Property Home_Page As String
    Public Property IC_Partner_Code As String
    Public Property Customer_Survey_Netigate As Boolean
    Public Property Bill_to_Customer_No As String
    Public Property Invoice_Copies As Integer
    Public Property Copy_Sell_to_Addr_to_Qte_From As String
    Public Property E_Invoice As Boolean
    Public Property In4mo_Invoice As Boolean
    Public Property Gen_Bus_Posting_Group As String
    Public Property VAT_Bus_Posting_Group As String
    Public Property Customer_Posting_Group As String
    Public Property Invoice_Disc_Code As String
    Public Property Allow_Line_Disc As Boolean
    Public Property Language_Code As String
    Public Property Currency_Code As String
    Public Property Prices_Including_VAT As Boolean
    Public Property HM_on_hold_Cust As Boolean
    Public Property Invoice_Type As String
    Public Property Copy_Ship_to_to_Bill_to As Boolean
    Public Property Factoring As Boolean
    Public Property Inkasso_kunde As Boolean
    Public Property Sales_Invoice_Operator As String
    Public Property E2B_Adress As String
    Public Property Application_Method As String
    Public Property Customer_Disc_Group As String
    Public Property Print_Statements As Boolean
    Public Property Last_Statement_No As Integer
    Public Property Reminder_Terms_Code As String
    Public Property Fin_Charge_Terms_Code As String
    Public Property Auto_Giro_Type As String
    Public Property Bank_Giro_No As String
    Public Property Plus_Giro_No As String
    Public Property Approval_Status As String
    Public Property RatingAddIn As String
    ''' <summary>
    ''' The _x0026_ sequences are part of the member names as written, so renaming them changes the
    ''' public names other code refers to.
    ''' </summary>
    Public Property D_x0026_B_Rating_Description As String
    Public Property D_x0026_B_Limit As Integer
    Public Property D_x0026_B_No_of_Defaults As Integer
    ''' <summary>
    ''' Turnover, result and share capital are Integer while amounts above are Decimal, so they hold
    ''' whole numbers only, up to Integer.MaxValue.
    ''' </summary>
    Public Property tblCustomerDetails_Turnover As Integer
    Public Property tblCustomerDetails_Result As Integer
    Public Property tblCustomerDetails_Share_Capital As Integer
    Public Property tblCustomerDetails_Legal_Form As String
    Public Property tblCustomerDetails_Legal_Form_Text As String
    Public Property tblCustomerDetails_Line_Of_Business_Code As String
    Public Property tblCustomerDetails_Line_Of_Business_Text As String
    ''' <summary>
    ''' Unlike the neighbouring counts, the employee count is a String, so it must be parsed before
    ''' any arithmetic.
    ''' </summary>
    Public Property tblCustomerDetails_No_Of_Employees As String
    Public Property D_x0026_B_Last_Updated As Date
    Public Property D_x0026_B_Branch As Boolean
    Public Property tblCustomerDetails_Main_Company_Customer_No As String
    Public Property D_x0026_B_Topmost_Company As String
    Public Property D_x0026_B_Parent_Company As String
    Public Property D_x0026_B_Monitoring_Profile_Code As String
    Public Property D_x0026_B_Duns_No As String
    Public Property Global_Dimension_1_Filter As String
    Public Property Global_Dimension_2_Filter As String
    Public Property Currency_Filter As String
    ''' <summary>
    ''' This class only stores the ETag and never reads or changes it.
    ''' </summary>
    Public Property ETag As String

End Class
End Namespace
