' Abstract base whose subclasses turn a raw QR string into typed data through Parse.
Namespace SupplierInvoice
Public MustInherit Class QrData


    Public Property QrString As String

    Public MustOverride Function Parse(ByVal qrString As String) As QrData

End Class
End Namespace
