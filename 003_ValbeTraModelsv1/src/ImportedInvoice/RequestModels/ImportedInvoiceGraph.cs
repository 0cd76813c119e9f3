/*
 * Tags ImportedInvoiceBase with the entity name "imported_invoice" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedInvoice.RequestModels
{
    [EntityName("imported_invoice")]
    public class ImportedInvoiceGraph : ImportedInvoiceBase
    {
    }
}
