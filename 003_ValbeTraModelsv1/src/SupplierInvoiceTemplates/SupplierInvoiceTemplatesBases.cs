/*
 * Minimal record of a named template: an Id, a Name and an optional Company link.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceTemplates
{
    public class SupplierInvoiceTemplatesBases
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public int? Company { get; set; }
    }
}
