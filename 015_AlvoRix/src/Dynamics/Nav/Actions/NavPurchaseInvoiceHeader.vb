' Maps purchase invoice headers to imported_supplierinvoice records of type "F", using
' MapToSupplierinvoice for new records and SetDataOnEntityInDb for stored ones. Both paths fill
' the same fields from the same properties, including the vendor's own invoice number, and both
' parse amounts with the invariant culture. The credit memo mapper differs in its type, has no
' vendor invoice number, and uses culture-dependent parsing.
Imports System.Globalization
Imports JalraTor
Imports AlvoRix.Dynamics.Nav.Models

Namespace Dynamics.Nav.Actions
    Public Class NavPurchaseInvoiceHeader
        Inherits NavEndpoint

        Public Sub New()
            Me.ResourceName = "PurchaseInvoiceHeader"
        End Sub

        ''' <summary>
        ''' Document_Date is cut to ten characters, which keeps only the date part when a time
        ''' follows; dec_total and dec_invoice_total both receive Amount_Including_VAT.
        ''' </summary>
        Public Function MapToSupplierinvoice(int_company As Integer, properties As Content) As imported_supplierinvoice
            Dim importedSupplierinvoice As imported_supplierinvoice = Nothing
            Try
                ' Project fields always start at 0 and "". The amounts are parsed with a point as
                ' decimal separator, e.g. "1234.50" becomes 1234,50.
                importedSupplierinvoice = New imported_supplierinvoice() With
                {
                    .int_project0 = 0,
                    .int_project1 = 0,
                    .int_project2 = 0,
                    .str_project = "",
                    .int_company = int_company,
                    .str_supplierinvoicetype = "F",
                    .int_documentno = properties("No"),
                    .time_supplierinvoicedate = Left(properties("Document_Date"), 10),
                    .str_suppliername = properties("Buy_from_Vendor_Name"),
                    .dec_sum = Double.Parse(properties("Amount"), CultureInfo.InvariantCulture),
                    .str_supplierinvoiceno = properties("Vendor_Invoice_No"),
                    .dec_total = Double.Parse(properties("Amount_Including_VAT"), CultureInfo.InvariantCulture),
                    .dec_invoice_total = Double.Parse(properties("Amount_Including_VAT"), CultureInfo.InvariantCulture)
                }
            Catch ex As Exception
                ' Failures are rethrown with their own message and the inner message in the text,
                ' and the original is kept as the inner exception.
                Throw New Exception(String.Format("Error on mapping nav properties to imported_supplierinvoice {0} - {1}", ex.Message, ex.InnerException?.Message), ex)
            End Try
            Return importedSupplierinvoice
        End Function

        ''' <summary>
        ''' Every refresh forces the project fields back to 0 and an empty string, which overwrites
        ''' any values the stored record held; company and document number are left as they are.
        ''' </summary>
        Public Sub SetDataOnEntityInDb(properties As Content, entityInDb As imported_supplierinvoice)
            entityInDb.int_project0 = 0
            entityInDb.int_project1 = 0
            entityInDb.int_project2 = 0
            entityInDb.str_project = ""
            entityInDb.str_supplierinvoicetype = "F"
            entityInDb.time_supplierinvoicedate = Left(properties("Document_Date"), 10)
            entityInDb.str_suppliername = properties("Buy_from_Vendor_Name")
            entityInDb.dec_sum = Double.Parse(properties("Amount"), CultureInfo.InvariantCulture)
            entityInDb.str_supplierinvoiceno = properties("Vendor_Invoice_No")
            entityInDb.dec_total = Double.Parse(properties("Amount_Including_VAT"), CultureInfo.InvariantCulture)
            entityInDb.dec_invoice_total = Double.Parse(properties("Amount_Including_VAT"), CultureInfo.InvariantCulture)
        End Sub
    End Class
End Namespace
