/*
 * Holds one imported supplier invoice as settable properties with no logic. Id is the only
 * non-nullable member, and the amounts are nullable decimals.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedSupplierInvoice
{
    public class ImportedSupplierInvoiceBase
    {
        /// <summary>
        /// The three numbered project fields are int?, separate from the string Project further
        /// down; nothing here derives one from the other.
        /// </summary>
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
        public int? DocumentNo { get; set; }
        public int? Company { get; set; }
        /// <summary>
        /// The invoice date and Paid are strings, so their content is stored exactly as assigned
        /// and no date or format check is made.
        /// </summary>
        public string SupplierInvoicedDate { get; set; }
        public string SupplierName { get; set; }
        public string SupplierInvoiceType { get; set; }
        public decimal? Sum { get; set; }
        public string SupplierInvoiceNo { get; set; }
        public int? NoDelete { get; set; }
        public string Paid { get; set; }
        public int Id { get; set; }
        public Guid? GuidId { get; set; }
        public decimal? Total { get; set; }
        public decimal? InvoiceTotal { get; set; }
        public string Project { get; set; }
    }
}
