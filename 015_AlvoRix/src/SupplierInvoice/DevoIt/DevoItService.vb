' Declares a class that has no members and holds no state.
Namespace SupplierInvoice.DevoIt
Public Class DevoItService
End Class
End Namespace
