' Maps purchase credit memo headers to imported_supplierinvoice records marked with type "K",
' either creating one for a company or refreshing a stored one. Both paths reset the project
' fields to 0 and an empty string, and both totals come from Amount_Including_VAT. Amounts have a
' point swapped for a comma before they are parsed with the current culture, so the parse depends
' on that culture's decimal separator.
Imports JalraTor
Imports AlvoRix.Dynamics.Nav.Models

Namespace Dynamics.Nav.Actions
    Public Class NavPurchaseCreditMemoHeader
        Inherits NavEndpoint

        Public Sub New()
            Me.ResourceName = "PurchaseCreditMemoHeader"
        End Sub

        Public Function MapToSupplierinvoice(int_company As Integer, properties As Content) As imported_supplierinvoice
            Dim importedSupplierinvoice As imported_supplierinvoice = Nothing
            Try
                importedSupplierinvoice = New imported_supplierinvoice() With
                {
                    .int_project0 = 0,
                    .int_project1 = 0,
                    .int_project2 = 0,
                    .str_project = "",
                    .int_company = int_company,
                    .str_supplierinvoicetype = "K",
                    .int_documentno = properties("No"),
                    .time_supplierinvoicedate = Left(properties("Document_Date"), 10),
                    .str_suppliername = properties("Buy_from_Vendor_Name"),
                    .dec_sum = Double.Parse(Replace(properties("Amount"), ".", ",")),
                    .dec_total = Double.Parse(Replace(properties("Amount_Including_VAT"), ".", ",")),
                    .dec_invoice_total = Double.Parse(Replace(properties("Amount_Including_VAT"), ".", ","))
                }
            Catch ex As Exception
                ' Any mapping failure is rethrown with its message and its inner exception's
                ' message in the text, and the original is kept as the inner exception.
                Throw New Exception(String.Format("Error on mapping nav properties to imported_supplierinvoice {0} - {1}", ex.Message, ex.InnerException?.Message), ex)
            End Try
            Return importedSupplierinvoice
        End Function

        ''' <summary>
        ''' Unlike the mapping, this has no try block, so a parse failure surfaces unwrapped;
        ''' company and document number keep their stored values.
        ''' </summary>
        Public Sub SetDataOnEntityInDb(properties As Content, entityInDb As imported_supplierinvoice)
            entityInDb.int_project0 = 0
            entityInDb.int_project1 = 0
            entityInDb.int_project2 = 0
            entityInDb.str_project = ""
            entityInDb.str_supplierinvoicetype = "K"
            entityInDb.time_supplierinvoicedate = Left(properties("Document_Date"), 10)
            entityInDb.str_suppliername = properties("Buy_from_Vendor_Name")
            entityInDb.dec_sum = Double.Parse(Replace(properties("Amount"), ".", ","))
            entityInDb.dec_total = Double.Parse(Replace(properties("Amount_Including_VAT"), ".", ","))
            entityInDb.dec_invoice_total = Double.Parse(Replace(properties("Amount_Including_VAT"), ".", ","))
        End Sub
    End Class
End Namespace
