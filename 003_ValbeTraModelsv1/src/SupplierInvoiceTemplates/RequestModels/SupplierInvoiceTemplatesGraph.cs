/*
 * Empty subclass of SupplierInvoiceTemplatesBases, tagged with the entity name
 * supplierinvoice_templates.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceTemplates.RequestModels
{
    [EntityName("supplierinvoice_templates")]
    public class SupplierInvoiceTemplatesGraph : SupplierInvoiceTemplatesBases
    {
    }
}
