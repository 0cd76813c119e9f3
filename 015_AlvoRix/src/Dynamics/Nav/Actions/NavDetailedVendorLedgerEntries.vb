' Maps one detailed vendor ledger entry, read as Content, onto an
' imported_supplierinvoice_payment. MapToSupplierinvoicePayment builds a new record for a company,
' and SetDataOnEntryinDb refreshes a stored one from the same Amount and Posting_Date fields. The
' constructor only sets the inherited ResourceName.
Imports System.Globalization
Imports JalraTor
Imports AlvoRix.Dynamics.Nav.Models

Namespace Dynamics.Nav.Actions
    Public Class NavDetailedVendorLedgerEntries
        Inherits NavEndpoint

        Public Sub New()
            Me.ResourceName = "DetailedVendorLedgerEntries"
        End Sub

        ''' <summary>
        ''' Amount is parsed with a point as decimal separator, and the posting date is cut to its first
        ''' ten characters.
        ''' </summary>
        Public Function MapToSupplierinvoicePayment(int_company As Integer, properties As Content) As imported_supplierinvoice_payment
            Return New imported_supplierinvoice_payment() With
            {
                .int_company = int_company,
                .dec_sum = Double.Parse(properties("Amount"), CultureInfo.InvariantCulture),
                .int_documentno = properties("Document_No"),
                .time_payment_date = Left(properties("Posting_Date"), 10),
                .int_rownum = properties("Entry_No")
            }
        End Function

        ''' <summary>
        ''' Only the amount and the date are rewritten, so company, document number and row number
        ''' keep their stored values.
        ''' </summary>
        Public Function SetDataOnEntryinDb(properties As Content, importedSupplierInvoicePayment As imported_supplierinvoice_payment)
            importedSupplierInvoicePayment.dec_sum = Double.Parse(properties("Amount"), CultureInfo.InvariantCulture)
            importedSupplierInvoicePayment.time_payment_date = Left(properties("Posting_Date"), 10)
        End Function
    End Class
End Namespace
