Namespace SupplierInvoice
Public Class ProposedSupplierInputArgs
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until a caller assigns one.
    ''' </summary>
    Public Property supplier As JalraTor.imported_supplier
    ''' <summary>
    ''' These identifier strings start empty rather than Nothing.
    ''' </summary>
    Public Property BGiro As String = ""
    Public Property PGiro As String = ""
    Public Property Orgnr As String = ""
    Public Property Telefon As String = ""
    Public Property Telefon2 As String = ""


End Class
End Namespace
