/*
 * Holds one imported_discount row, pairing article and customer number strings with nullable
 * decimal price, discount and coverage values; it computes nothing from them.
 */
using System;

namespace JalraTor.EntityFramework
{
	public partial class imported_discount
	{
		public string str_article_no { get; set; }
		public string str_customer_no { get; set; }
		public decimal? dec_price { get; set; }
		public decimal? dec_discount { get; set; }
		public decimal? dec_coverage { get; set; }
		public int? int_company { get; set; }
		public int? int_nodelete { get; set; }
		public int id { get; set; }
		public Guid? guid_id { get; set; }
		public string str_pricelist { get; set; }
	}

}
