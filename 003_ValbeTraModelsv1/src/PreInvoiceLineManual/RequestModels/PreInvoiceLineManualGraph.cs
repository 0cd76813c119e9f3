/*
 * Adds no members to PreInvoiceLineManualBase; only tags it with
 * EntityName("preinvoice_line_manual").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.PreInvoiceLineManual.RequestModels
{
    [EntityName("preinvoice_line_manual")]
    public class PreInvoiceLineManualGraph : PreInvoiceLineManualBase
    {
    }
}
