/*
 * Read shape for an invoiceview row: invoice fields plus bookkeeping status, month and debt, with
 * dates held as strings and no logic.
 */
namespace JalraTor.EntityFramework
{
	/// <summary>
	/// invoiceview
	/// </summary>
	public partial class invoiceview
	{
        public int? int_documentno { get; set; }
        public int? int_company { get; set; }
        public int? int_project0 { get; set; }
        public int? int_project1 { get; set; }
        public int? int_project2 { get; set; }
        public string time_invoicedate { get; set; }
        public string str_invoicetype { get; set; }
        public decimal? dec_sum { get; set; }
        public string str_customername { get; set; }
        public string str_bookkeepingstatus { get; set; }
        /// <summary>
        /// The only non-nullable number besides none else in this class, so it cannot hold null and
        /// a new instance holds 0; str_bookkeepingstatus is a separate string and nothing keeps the
        /// two in step.
        /// </summary>
        public int	int_bookkeepingstatus { get; set; }
        public string str_project { get; set; }
        public string time_invoicemonth { get; set; }
        public string str_due_date { get; set; }
        public string time_paid { get; set; }
        public decimal? dec_debt { get; set; }
	}
}
