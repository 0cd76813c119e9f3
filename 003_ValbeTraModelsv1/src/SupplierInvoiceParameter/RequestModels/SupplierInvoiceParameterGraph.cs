/*
 * Adds no members to SupplierInvoiceParameterBase and only tags it with the entity name
 * supplierinvoice_parameter.
 */
using MelroroEnums.Document.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceParameter.RequestModels
{
    [EntityName("supplierinvoice_parameter")]
    public class SupplierInvoiceParameterGraph : SupplierInvoiceParameterBase
    {
    }
}
