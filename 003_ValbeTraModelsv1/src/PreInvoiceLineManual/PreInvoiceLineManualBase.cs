/*
 * A priced line record: article number and name, decimal Quantity, Price, PriceBuy and Discount,
 * unit id and text, and keys to a Workorder, Supplier, Salesman and a three-part project number.
 */
using System;

namespace ValbeTra.Models.v1.PreInvoiceLineManual
{
    public class PreInvoiceLineManualBase
    {
        public int Id { get; set; }

        public int? Workorder { get; set; }

        /// <summary>
        /// Date is kept as a string while Start and End below are DateTime?, so the two kinds of
        /// date need different handling.
        /// </summary>
        public string Date { get; set; }

        public string ArticleNo { get; set; }

        public string Name { get; set; }

        public decimal? Quantity { get; set; }

        public int? UnitId { get; set; }

        public string Unit { get; set; }

        public decimal? Price { get; set; }

        public decimal? PriceBuy { get; set; }

        public int? ProductType { get; set; }

        public DateTime? Created { get; set; }

        public DateTime? Modified { get; set; }

        public string ImportedArticleNo { get; set; }

        public string ImportedName { get; set; }

        public int? NoCost { get; set; }

        public int? SummaryExtra { get; set; }

        public decimal? Discount { get; set; }

        public int? Calculus { get; set; }

        /// <summary>
        /// Project0, Project1 and Project2 form the same three-part key that ProjectBase and
        /// WorkorderBase carry.
        /// </summary>
        public int? Project0 { get; set; }

        public int? Project1 { get; set; }

        public int? Project2 { get; set; }

        public int? Supplier { get; set; }

        public int? ImportedEdiNote { get; set; }

        public int? Flags { get; set; }

        public int? Exclude { get; set; }

        public int? Salesman { get; set; }

        public DateTime? Start { get; set; }

        public DateTime? End { get; set; }
    }
}
