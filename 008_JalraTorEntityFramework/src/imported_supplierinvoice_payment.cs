/*
 * Holds one imported_supplierinvoice_payment row: a nullable amount and document number, a string
 * payment date, a row number and a subtype string.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class imported_supplierinvoice_payment
    {
        public int id { get; set; }
        public int? int_company { get; set; }
        public decimal? dec_sum { get; set; }
        public int? int_documentno { get; set; }
        public String time_payment_date { get; set; }
        public int? int_nodelete { get; set; }
        public int? int_rownum { get; set; }
        public String str_subtype { get; set; }
    }
}
