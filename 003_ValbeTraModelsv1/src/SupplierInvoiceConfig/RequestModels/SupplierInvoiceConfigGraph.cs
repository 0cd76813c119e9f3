/*
 * Empty subclass of SupplierInvoiceConfigBase, tagged with the entity name supplierinvoice_config.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceConfig.RequestModels
{
    [EntityName("supplierinvoice_config")]
    public class SupplierInvoiceConfigGraph : SupplierInvoiceConfigBase
    {
    }
}
