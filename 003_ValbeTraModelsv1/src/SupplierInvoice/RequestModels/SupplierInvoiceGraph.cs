/*
 * Adds no members to SupplierInvoiceBase and only tags it with the entity name supplierinvoice.
 */
using MelroroEnums.Document.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoice.RequestModels
{
    [EntityName("supplierinvoice")]
    public class SupplierInvoiceGraph : SupplierInvoiceBase
    {
    }
}
