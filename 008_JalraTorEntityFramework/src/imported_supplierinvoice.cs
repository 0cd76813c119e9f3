/*
 * Holds one imported_supplierinvoice row, laid out much like imported_invoice but with supplier
 * fields; dates are strings and amounts are nullable decimals.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class imported_supplierinvoice
    {
        public int? int_project0 { get; set; }
        public int? int_project1 { get; set; }
        public int? int_project2 { get; set; }
        public int? int_documentno { get; set; }
        public int? int_company { get; set; }
        /// <summary>
        /// String date, so parsing and format checks are left to callers, and both null and empty
        /// are possible.
        /// </summary>
        public String time_supplierinvoicedate { get; set; }
        public string str_suppliername { get; set; }
        public string str_supplierinvoicetype { get; set; }
        public decimal? dec_sum { get; set; }
        public string str_supplierinvoiceno { get; set; }
        public int? int_nodelete { get; set; }
        public String time_paid { get; set; }
        public int id { get; set; }
        public Guid? guid_id { get; set; }
        /// <summary>
        /// dec_sum, dec_total and dec_invoice_total are stored separately; nothing here derives one
        /// from another.
        /// </summary>
        public decimal? dec_total { get; set; }
        public decimal? dec_invoice_total { get; set; }
        public string str_project { get; set; }
    }
}
