/*
 * Holds one payment toward an imported invoice document: sum, payment date string, row number,
 * reference and NoDelete flag, per company.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedInvoicePayment
{
    public class ImportedInvoicePaymentBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public decimal? Sum { get; set; }
        public int? DocumentNo { get; set; }
        public string PaymentDate { get; set; }
        public int? NoDelete { get; set; }
        public int? RowNum { get; set; }
        public int? Reference { get; set; }
    }
}
