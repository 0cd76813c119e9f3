' Carries three values: a found flag, a project string and a work-order integer.
Namespace SupplierInvoice
Public Class ProjectExtracted
    Public Property ProjectFound As Boolean
    Public Property Project As String
    Public Property Workorder As Integer

End Class
End Namespace
