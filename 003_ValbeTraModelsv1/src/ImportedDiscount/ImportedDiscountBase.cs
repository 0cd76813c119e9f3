/*
 * Holds a price, discount and coverage for an article and customer number pair, with company,
 * price list, NoDelete and GuidId; Id is non-nullable.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedDiscount
{
    public class ImportedDiscountBase
    {
        public string ArticleNo { get; set; }
        public string CustomerNo { get; set; }
        public decimal? Price { get; set; }
        public decimal? Discount { get; set; }
        public decimal? Coverage { get; set; }
        public int? Company { get; set; }
        public int? NoDelete { get; set; }
        public int Id { get; set; }
        public Guid? GuidId { get; set; }
        public string PriceList { get; set; }
    }
}
