/*
 * Empty subclass of SupplierInvoiceLineBase, tagged with the entity name supplierinvoice_line.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceLine.RequestModels
{
    [EntityName("supplierinvoice_line")]
    public class SupplierInvoiceLineGraph : SupplierInvoiceLineBase
    {
    }
}
