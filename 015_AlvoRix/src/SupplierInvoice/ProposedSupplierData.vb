Namespace SupplierInvoice
''' <summary>
''' Pairs an imported supplier record with an integer confidence value.
''' </summary>
Public Class ProposedSupplierData
    Public Property ProposedSupplierConfidence As Integer = 0
    Public Property Supplier As JalraTor.imported_supplier
End Class
End Namespace
