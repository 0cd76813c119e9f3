/*
 * Holds one imported_pricecondition row tying a pricelist, an optional base pricelist, an item
 * number and a customer number to a nullable discount and price; it computes neither value.
 */
namespace JalraTor.EntityFramework
{
	/// <summary>
	/// Imported_pricecondition
	/// </summary>
	public partial class imported_pricecondition
	{
		#region Model
        public int id { get; set; }
        public int? int_company { get; set; }
        public string str_pricelist { get; set; }
        public string str_pricelist_base { get; set; }
        public string str_no { get; set; }
        public decimal? dec_discount { get; set; }
        public decimal? dec_price { get; set; }
        public string str_customer_no { get; set; }
        public int? int_category { get; set; }
        /// <summary>
        /// Nullable int with no meaning attached here, so null, 0 or any other number passes
        /// through as stored.
        /// </summary>
        public int? int_discount_in_price { get; set; }
		#endregion Model
	}
}
