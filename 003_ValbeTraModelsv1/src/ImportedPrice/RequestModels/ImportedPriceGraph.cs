/*
 * Tags ImportedPriceBase with the entity name "imported_price" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedPrice.RequestModels
{
    [EntityName("imported_price")]
    public class ImportedPriceGraph : ImportedPriceBase
    {
    }
}
