/*
 * Holds one line of a time report, linked by Timereport and ordered by LineNo. It carries article,
 * quantity, unit, prices, discount, imported values and adjustment data, and computes nothing.
 */
using MelroroEnums.Document.v1.TimeReportLines;
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.TimereportLine
{
    public class TimereportLineBase
    {
        public int Id { get; set; }
        public int? Timereport { get; set; }
        public int? LineNo { get; set; }
        public string ArticleNo { get; set; }
        public string Name { get; set; }
        public decimal? Quantity { get; set; }
        /// <summary>
        /// The unit is held both as an id and as text, and the two are set separately.
        /// </summary>
        public int? UnitId { get; set; }
        public string Unit { get; set; }
        public decimal? Price { get; set; }
        public decimal? PriceBuy { get; set; }
        public int? ProductType { get; set; }
        public int? Exclude { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public string ImportedArticleNo { get; set; }
        public string ImportedName { get; set; }
        public int? NoCost { get; set; }
        public decimal? Discount { get; set; }
        /// <summary>
        /// AdjustedQuantity sits beside Quantity rather than replacing it, with Adjusted as its own
        /// field; this class does not keep them in step.
        /// </summary>
        public decimal? AdjustedQuantity { get; set; }
        public int? Adjusted { get; set; }
        public string ImportedSalaryArticleNo { get; set; }
        public int? Supplier { get; set; }
        public int? ImportedEdiNote { get; set; }
        public int? Flags { get; set; }
        public int? Vehicle { get; set; }
        public int? SessionId { get; set; }
        public int? CopyId { get; set; }
    }
}
