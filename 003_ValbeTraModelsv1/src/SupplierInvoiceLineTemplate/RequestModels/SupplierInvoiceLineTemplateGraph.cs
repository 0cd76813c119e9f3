/*
 * Adds no members to SupplierInvoiceLineTemplateBase and only tags it with the entity name
 * supplierinvoice_linetemplate.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceLineTemplate.RequestModels
{
    [EntityName("supplierinvoice_linetemplate")]
    public class SupplierInvoiceLineTemplateGraph : SupplierInvoiceLineTemplateBase
    {
    }
}
