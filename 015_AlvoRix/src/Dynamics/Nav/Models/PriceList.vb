' Holds five text values and an ETag string as auto-properties with no logic; each starts as
' Nothing.
Namespace Dynamics.Nav.Models
Class PriceList
    Public Property Code As String
    Public Property Name As String
    Public Property Resource_Price_Template As String
    Public Property Expense_Price_Template As String
    Public Property Item_Price_Template As String

    Public Property ETag As String
End Class
End Namespace
