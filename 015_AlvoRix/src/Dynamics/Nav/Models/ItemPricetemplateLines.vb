' Holds one price template line as plain properties with no behaviour. Prices, factors and
' discounts are stored as given, with no range checks.
Namespace Dynamics.Nav.Models

Friend Class ItemPricetemplateLines

    Public Property Template As String

    Public Property Item_No As String

    Public Property Start_Date As Date

    Public Property Unit_of_Measure_Code As String

    Public Property Unit_Price As Decimal

    Public Property Currency_Code As String

    Public Property Unit_Cost_Factor As Decimal

    Public Property Line_Discount_Percent As Decimal

    Public Property Description As String

    Public Property Chargeability As String

    ''' <summary>
    ''' This Date is non-nullable, so an unset end date reads as Date.MinValue; nothing here checks
    ''' it against Start_Date.
    ''' </summary>
    Public Property End_Date As Date

    Public Property ETag As String

End Class
End Namespace
