' Plain data holder for one line of an expense price template. It has only auto-properties, so
' nothing here ties Price, Profit_Amount and Percentage together or checks the date range.
Namespace Dynamics.Nav.Models
    Friend Class ExpensePriceTemplateLines
        Public Property Template() As String
        Public Property Start_Date() As Date
        Public Property Expense_Code() As String
        Public Property Unit_Cost() As Decimal
        Public Property Task_Code() As String
        Public Property Chargeable() As Boolean
        Public Property Profit_Calculation() As String
        Public Property Percentage() As Decimal
        Public Property Profit_Amount() As Decimal
        Public Property Price() As Decimal
        Public Property Budget() As Boolean
        Public Property Currency_Code() As String
        Public Property Chargeability() As String
        Public Property Unit_of_Measure() As String
        ''' <summary>
        ''' An unset End_Date reads as Date.MinValue, and nothing here requires it to fall after
        ''' Start_Date.
        ''' </summary>
        Public Property End_Date() As Date
        Public Property Description() As String
        Public Property ETag() As String
    End Class
End Namespace
