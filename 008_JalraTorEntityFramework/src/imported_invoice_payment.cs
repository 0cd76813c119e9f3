/*
 * Holds one imported_invoice_payment row; the payment date is a plain string, so format handling
 * stays with the caller, and the amount and ids are all nullable.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class imported_invoice_payment
    {
        public int id { get; set; }
        public int? int_company { get; set; }
        public decimal? dec_sum { get; set; }
        public int? int_documentno { get; set; }
        public String time_payment_date { get; set; }
        public int? int_nodelete { get; set; }
        public int? int_rownum { get; set; }
        public int? int_reference { get; set; }
    }
}
