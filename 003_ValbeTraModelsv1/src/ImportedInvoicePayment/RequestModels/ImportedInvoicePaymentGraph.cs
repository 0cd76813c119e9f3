/*
 * Tags ImportedInvoicePaymentBase with the entity name "imported_invoice_payment" and adds no
 * members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedInvoicePayment.RequestModels
{
    [EntityName("imported_invoice_payment")]
    public class ImportedInvoicePaymentGraph : ImportedInvoicePaymentBase
    {
    }
}
