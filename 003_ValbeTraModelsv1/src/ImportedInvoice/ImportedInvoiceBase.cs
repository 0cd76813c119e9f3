/*
 * Holds an imported invoice summary for a company: document number, customer, type, sums and paid
 * state, project links and cancel flag.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedInvoice
{
    public class ImportedInvoiceBase
    {
        public int? DocumentNo { get; set; }
        public int? Company { get; set; }
        /// <summary>
        /// InvoiceDate, DueDate and Paid are strings, so no date parsing happens here, and Sum,
        /// Total and InvoiceTotal are kept side by side without any computed relation.
        /// </summary>
        public string InvoiceDate { get; set; }
        public string CustomerName { get; set; }
        public string InvoiceType { get; set; }
        public decimal? Sum { get; set; }
        public string Paid { get; set; }
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
        public int? NoDelete { get; set; }
        public string DueDate { get; set; }
        public int? Canceled { get; set; }
        public int Id { get; set; }
        public Guid? GuidId { get; set; }
        public decimal? Total { get; set; }
        public decimal? InvoiceTotal { get; set; }
        public string Project { get; set; }
    }    
}
