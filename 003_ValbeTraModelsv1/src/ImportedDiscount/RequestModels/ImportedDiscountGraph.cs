/*
 * Tags ImportedDiscountBase with the entity name "imported_discount" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedDiscount.RequestModels
{
    [EntityName("imported_discount")]
    public class ImportedDiscountGraph : ImportedDiscountBase
    {
    }
}
