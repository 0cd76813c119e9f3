' Holds a list of strings and a string-to-string dictionary, both initialised empty.
Namespace SupplierInvoice
Public Class DomainData
    Public Property domainData As List(Of String) = New List(Of String)
    Public Property domainDataDict As Dictionary(Of String, String) = New Dictionary(Of String, String)()

End Class
End Namespace
