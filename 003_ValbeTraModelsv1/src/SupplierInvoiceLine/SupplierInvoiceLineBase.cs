/*
 * Holds one accounting line of a supplier invoice, linked through SupplierInvoice. It carries
 * account, profit centre, project, amount, accrual settings and charge data. Fields are
 * independent auto-properties, and no total or charge is computed here.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceLine
{
    public class SupplierInvoiceLineBase
    {
        public int Id { get; set; }
        public int? SupplierInvoice { get; set; }
        public string AccountNumber { get; set; }
        public string ProfitCentre { get; set; }
        public string Project { get; set; }
        public decimal? Amount { get; set; }
        public int? LineNo { get; set; }
        public string Auto { get; set; }
        public int? InsertSPCS { get; set; }
        public int? Locked { get; set; }
        public string AccountText { get; set; }
        /// <summary>
        /// Typed long, whereas SupplierInvoiceBase.Project0 to Project2 are int, so values moving
        /// from a line to an invoice need an explicit narrowing conversion.
        /// </summary>
        public long? Project0 { get; set; }
        public long? Project1 { get; set; }
        public long? Project2 { get; set; }
        public int? SessionId { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? Workorder { get; set; }
        public decimal? Quantity { get; set; }
        /// <summary>
        /// Accrual settings are a start date, a month count and three counter strings, each set
        /// independently with no cross-check here.
        /// </summary>
        public DateTime? AccrualStartDate { get; set; }
        public int? AccrualMonths { get; set; }
        public int? PreInvoice { get; set; }
        public string AccrualCounterAccount { get; set; }
        public string AccrualCounterProject { get; set; }
        public string AccrualCounterProfitcentreCode { get; set; }
        public int? Exclude { get; set; }
        public decimal? ChargePercent { get; set; }
        public int? Category { get; set; }
        public decimal? InvoiceSum { get; set; }
        public string InvoiceText { get; set; }
        public decimal? MaxCharge { get; set; }
        public decimal? OverheadPercent { get; set; }
        public string ArticleNo { get; set; }
    }
}
