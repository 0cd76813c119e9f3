''' <summary>
''' Carries account and VAT code fields plus a service account; with no initializers, unset strings
''' stay Nothing.
''' </summary>
Public Class ArticleAccountingKind
    Public Salesaccount As String
    Public ConstructionAccount As String
    Public EuAccount As String
    Public EuvatAccount As String
    Public ExportAccount As String
    Public PurchaseAccount As String
    Public StockAccount As String
    Public VatCode As String
    Public AccountService As String
End Class
