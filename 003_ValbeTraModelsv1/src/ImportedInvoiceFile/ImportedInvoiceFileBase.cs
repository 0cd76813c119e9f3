/*
 * Holds an invoice file as a byte array keyed by company and document number.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedInvoiceFile
{
    public class ImportedInvoiceFileBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public int? DocumentNo { get; set; }
        public byte[] Invoice { get; set; }
    }
}
