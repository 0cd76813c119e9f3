/*
 * Holds one imported_invoice row with no logic; its dates are held as strings and its amounts as
 * separate nullable decimals.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class imported_invoice
    {
        public int? int_documentno { get; set; }
        public int? int_company { get; set; }
        /// <summary>
        /// time_invoicedate, time_paid and str_due_date are strings rather than DateTime, so this
        /// class neither parses nor checks their format and callers must convert them before
        /// comparing.
        /// </summary>
        public String time_invoicedate { get; set; }
        public string str_customername { get; set; }
        public string str_invoicetype { get; set; }
        public decimal? dec_sum { get; set; }
        public String time_paid { get; set; }
        public int? int_project0 { get; set; }
        public int? int_project1 { get; set; }
        public int? int_project2 { get; set; }
        public int? int_nodelete { get; set; }
        public string str_due_date { get; set; }
        public int? int_canceled { get; set; }
        /// <summary>
        /// Non-nullable id, 0 on a new instance, while int_documentno beside it can be null.
        /// </summary>
        public int id { get; set; }
        public Guid? guid_id { get; set; }
        public decimal? dec_total { get; set; }
        public decimal? dec_invoice_total { get; set; }
        public string str_project { get; set; }
    }
}
