/*
 * Models one imported supplier invoice payment as settable properties with no logic. PaymentDate
 * is kept as a string, so no date format is enforced.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedSupplierInvoicePayment
{
    public class ImportedSupplierInvoicePaymentBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public decimal? Sum { get; set; }
        public int? DocumentNo { get; set; }
        public string PaymentDate { get; set; }
        public int? NoDelete { get; set; }
        public int? RowNum { get; set; }
        public string Subtype { get; set; }
    }
}
