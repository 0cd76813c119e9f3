/*
 * One line of a timereport: article, decimal Quantity, Price, Pricebuy and Discount, unit and
 * supplier ids, and an AdjustedQuantity beside Quantity. Most names match PreInvoiceLineManualBase
 * apart from casing, such as Pricebuy and Producttype.
 */
using ValbeTra.Models.Attributes;
using System;
using System.Web;

namespace ValbeTra.Models.v1.Timereport
{
    public class TimereportLineBase
    {
        public int Id { get; set; }

        public int? TimereportId { get; set; }

        public int? LineNo { get; set; }

        public string ArticleNo { get; set; }

        public string Name { get; set; }

        public decimal? Quantity { get; set; }

        public int? UnitId { get; set; }

        public string Unit { get; set; }

        public decimal? Price { get; set; }

        public decimal? Pricebuy { get; set; }

        public int? Producttype { get; set; }

        public int? Exclude { get; set; }

        public DateTime? Created { get; set; }

        public DateTime? Modified { get; set; }

        public string ImportedArticleNo { get; set; }

        public string ImportedName { get; set; }

        public int? NoCost { get; set; }

        public decimal? Discount { get; set; }

        /// <summary>
        /// AdjustedQuantity is held separately from Quantity, with Adjusted as a nullable int
        /// beside it; neither overwrites the other here.
        /// </summary>
        public decimal? AdjustedQuantity { get; set; }

        public int? Adjusted { get; set; }

        public string ImportedSalaryArticleNo { get; set; }

        public int? Supplier { get; set; }

        /// <summary>
        /// ImportedEdiNote, SessionId and CopyId are the three properties marked InternalOnly.
        /// </summary>
        [InternalOnly]
        public int? ImportedEdiNote { get; set; }

        public int? Flags { get; set; }

        public int? VehicleId { get; set; }

        [InternalOnly]
        public int? SessionId { get; set; }

        [InternalOnly]
        public int? CopyId { get; set; }
    }
}
