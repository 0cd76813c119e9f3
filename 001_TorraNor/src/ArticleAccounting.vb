''' <summary>
''' Holds an article's account codes, VAT code and housework settings as public fields, with strings
''' defaulting to empty and integers to zero.
''' </summary>
Public Class ArticleAccounting
    Public Salesaccount As String = ""
    Public ConstructionAccount As String = ""
    Public EuAccount As String = ""
    Public EuvatAccount As String = ""
    Public ExportAccount As String = ""
    Public PurchaseAccount As String = ""
    Public StockAccount As String = ""
    Public HouseworkTypeId As Integer = 0
    Public IsHousework As Integer = 0
    Public VatCode As String = ""
End Class
