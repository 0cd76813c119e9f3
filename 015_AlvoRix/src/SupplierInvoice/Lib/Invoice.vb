' Pairs an invoice's OCR text with its extracted fields. Every field is a String whatever its dec,
' str or int prefix suggests, and no parsing is done here.
Namespace SupplierInvoice.Lib
Public Class Invoice
    Public Property Ocr As String
    Public Property NamedEntities As NamedEntities


    ''' <summary>
    ''' Leaves NamedEntities as Nothing until a caller assigns one.
    ''' </summary>
    Public Sub New()

    End Sub


End Class

Public Class NamedEntities
    Public Property dec_total As String
    Public Property dec_vat_amount As String
    Public Property str_invoice_date As String
    Public Property str_due_date As String
    Public Property str_invoice_number As String
    Public Property str_organisation_number As String
    Public Property int_constructionvat As String
    Public Property str_customer_number As String
    Public Property str_profit_centre As String
    Public Property str_supplier_name As String
    Public Property str_supplier_numbe As String

End Class
End Namespace
