/*
 * Tags ImportedCurrencyBase with the entity name "imported_currency" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedCurrency.RequestModels
{
    [EntityName("imported_currency")]
    public class ImportedCurrencyGraph : ImportedCurrencyBase
    {
    }
}
