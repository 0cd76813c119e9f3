' Pairs an integer score with a list of log strings, which starts as Nothing.
Namespace SupplierInvoice
Public Class FraudScore
    Public Property Val As Integer
    Public Property FraudLogList As List(Of String)
End Class
End Namespace
