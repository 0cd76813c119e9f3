/*
 * Holds one imported_voucher line with no logic: document number, type, string date, account
 * number, nullable amount, verification and row numbers, project slots and flags.
 */
using System;

namespace JalraTor.EntityFramework
{
	/// <summary>
	/// imported_voucher
	/// </summary>
	public partial class imported_voucher
	{

        #region Model
        public int? int_documentno { get; set; }
        public string str_type { get; set; }
        public int? int_company { get; set; }
        /// <summary>
        /// String, not DateTime, so the value is neither parsed nor checked here.
        /// </summary>
        public String time_date { get; set; }
        public string str_info { get; set; }
        public decimal? dec_sum { get; set; }
        public int? int_project0 { get; set; }
        public int? int_project1 { get; set; }
        public int? int_project2 { get; set; }
        /// <summary>
        /// str_yearid is a string while int_verification and int_row are nullable ints, and nothing
        /// here makes their combination unique.
        /// </summary>
        public string str_yearid { get; set; }
        public int? int_verification { get; set; }
        public int? int_row { get; set; }
        public int? int_nodelete { get; set; }
        public int id { get; set; }
        public string str_account_number { get; set; }
        public int? int_deleted { get; set; }
        public Guid? guid_id { get; set; }
        public string str_project { get; set; }
		#endregion Model

	}
}
