' Holds one invoice record with every field kept as unparsed text. A record is either created
' empty and filled later, or built from a CSV row that has already been split, with columns mapped
' to properties by position.
Namespace SupplierInvoice.DevoIt
Public Class DevoItDto
    Public Property CompanyNumber As String
    Public Property InvoiceNumber As String
    Public Property InvoiceDate As String
    Public Property InvoiceScanningDate As String
    Public Property InvoiceDueDate As String
    Public Property Currency As String
    Public Property InvoiceTotalAmmount As String
    Public Property InvoiceVatAmmount As String
    Public Property InvoiceNetAmmount As String
    Public Property InvoicePlusGiro As String
    Public Property InvoiceBankGiro As String
    Public Property Reference As String
    Public Property Customer As String
    Public Property Reminder As String
    Public Property ImageFile As String


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Needs at least 30 columns because index 29 is read; a shorter row makes indexing throw.
    ''' Columns 11 to 14 and 16 to 26 are skipped, so inserting a column shifts every mapping after
    ''' it.
    ''' </summary>
    Public Sub New(csvArray As String())
        Me.CompanyNumber = csvArray(0)
        Me.InvoiceNumber = csvArray(1)
        Me.InvoiceDate = csvArray(2)
        Me.InvoiceScanningDate = csvArray(3)
        Me.InvoiceDueDate = csvArray(4)
        Me.Currency = csvArray(5)
        Me.InvoiceTotalAmmount = csvArray(6)
        Me.InvoiceVatAmmount = csvArray(7)
        Me.InvoiceNetAmmount = csvArray(8)
        Me.InvoicePlusGiro = csvArray(9)
        Me.InvoiceBankGiro = csvArray(10)

        Me.Reference = csvArray(15)
        Me.Customer = csvArray(27)

        Me.Reminder = csvArray(28)
        Me.ImageFile = csvArray(29)
    End Sub
End Class
End Namespace
