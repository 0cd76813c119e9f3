/*
 * Holds one line of an imported EDI note, tied to its note through the EdiNote int, with article,
 * quantities, prices, discount and flags.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedEdiNoteLine
{
    public class ImportedEdiNoteLineBase
    {
        public int Id { get; set; }
        public int? EdiNote { get; set; }
        public string ArticleNo { get; set; }
        public string Name { get; set; }
        public decimal? Quantity { get; set; }
        public decimal? PriceBuy { get; set; }
        public string Unit { get; set; }
        public int? Exclude { get; set; }
        public int? NoCost { get; set; }
        public decimal? Discount { get; set; }
        public int? SummaryExtra { get; set; }
        public decimal? Price { get; set; }
        /// <summary>
        /// InvoiceQuantity sits beside Quantity and Price beside PriceBuy; no value is derived from
        /// another here.
        /// </summary>
        public decimal? InvoiceQuantity { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
