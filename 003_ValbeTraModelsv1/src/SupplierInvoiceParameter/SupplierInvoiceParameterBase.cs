/*
 * Groups nullable settings linked to a Company: exclude, invoiced and pre-invoice flags, a charge
 * percent, category, three project links, a workorder, invoice sum and text, and an account
 * number. It has no logic.
 */
using MelroroEnums.Document.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceParameter
{
    public class SupplierInvoiceParameterBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public int? Exclude { get; set; }
        public int? DocumentNo { get; set; }
        public decimal? ChargePercent { get; set; }
        public int? Invoiced { get; set; }
        public int? PreInvoice { get; set; }
        public int? Category { get; set; }
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
        public decimal? InvoiceSum { get; set; }
        public int? Workorder { get; set; }
        public string InvoiceText { get; set; }
        public string AccountNumber { get; set; }
    }
}
