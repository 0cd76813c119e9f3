/*
 * Holds one imported_edinote_line row: article number, name and unit text, quantities, prices, a
 * discount and a few nullable integer switches, all kept as given with no arithmetic done here.
 */
using System;
using System.Data.SqlClient;

namespace JalraTor.EntityFramework
{
	/// <summary>
	/// imported_edinote_line
	/// </summary>
	public partial class imported_edinote_line
	{
		#region  Model
		public int id { get; set; }
        public int? int_edinote { get; set; }
        public string str_article_no { get; set; }
        public string str_name { get; set; }
        /// <summary>
        /// Quantities and prices are decimal?, so exact base-10 values are kept and null stays
        /// distinct from zero; no line total is derived from them in this class.
        /// </summary>
        public decimal? dec_quantity { get; set; }
        public decimal? dec_pricebuy { get; set; }
        public string str_unit { get; set; }
        public int? int_exclude { get; set; }
        public int? int_nocost { get; set; }
        public decimal? dec_discount { get; set; }
        public int? int_summaryextra { get; set; }
        public decimal? dec_price { get; set; }
        public decimal? dec_invoicequantity { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }

		#endregion Model

	}
}
