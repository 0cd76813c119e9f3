' Holds count tables that start as Nothing; its Tuple keys compare by value, unlike the String()
' keys Helper uses.
Namespace SupplierInvoice.Models
Public Class Index
    Public Property TokenIndex As Dictionary(Of String, Integer)
    Public Property GenerativeIndex As Dictionary(Of String, Dictionary(Of String, Integer))
    Public Property BigramIndex As Dictionary(Of Tuple(Of String, String), Integer)
    Public Property TrigramIndex As Dictionary(Of Tuple(Of String, String, String), Integer)


End Class
End Namespace
