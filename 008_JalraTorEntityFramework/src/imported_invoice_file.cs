/*
 * Holds one invoice as a raw byte array alongside nullable company and document number ids.
 */
namespace JalraTor.EntityFramework
{
   public partial class imported_invoice_file
    {
        public int id { get; set; }
        public int? int_company { get; set; }
        public int? int_documentno { get; set; }
        public byte[] bin_invoice { get; set; } 
    }
}
