/*
 * Tags ImportedInvoiceFileBase with the entity name "imported_invoice_file" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedInvoiceFile.RequestModels
{
    [EntityName("imported_invoice_file")]
    public class ImportedInvoiceFileGraph : ImportedInvoiceFileBase
    {
    }
}
