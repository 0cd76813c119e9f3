/*
 * Tags ImportedCustomerBase with the entity name "imported_customer" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedCustomer.RequestModels
{
    [EntityName("imported_customer")]
    public class ImportedCustomerGraph : ImportedCustomerBase
    {
    }
}
