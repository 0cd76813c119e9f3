/*
 * Differs from ImportedPriceConditionBase only by its EntityName attribute, set to
 * imported_pricecondition; it declares no members of its own.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedPriceCondition;

namespace ValbeTra.Models.v1.ImportedPriceCondition.RequestModels
{
    [EntityName("imported_pricecondition")]
    public class ImportedPriceConditionGraph : ImportedPriceConditionBase
    {
    }
}
