' Wraps a list of invoice texts, keeping the caller's list object; Tokens and Vocabulary start as
' Nothing.
Namespace SupplierInvoice.Models
Public Class Corpus
    Public Property Invoices As List(Of String)
    Public Property Tokens As List(Of String)
    Public Property Vocabulary As List(Of String)

    Public Sub New(invoicesArg As List(Of String))
        Invoices = invoicesArg
    End Sub
End Class
End Namespace
