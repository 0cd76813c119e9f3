/*
 * Carries one imported price condition as settable properties with no behaviour or validation.
 * Only Id is non-nullable, so a fresh instance starts with Id 0 and every other member null.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedPriceCondition
{
    public class ImportedPriceConditionBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public string PriceList { get; set; }
        public string PriceListBase { get; set; }
        public string No { get; set; }
        /// <summary>
        /// Discount and Price are separate nullable decimals, and nothing here keeps them
        /// consistent with each other.
        /// </summary>
        public decimal? Discount { get; set; }
        public decimal? Price { get; set; }
        public string CustomerNo { get; set; }
        public int? Category { get; set; }
        public int? DiscountInPrice { get; set; }
    }
}
