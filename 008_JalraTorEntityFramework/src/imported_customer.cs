/*
 * Holds the fields of one imported_customer record as auto-properties, with no constructor,
 * validation or logic, so values are stored and returned exactly as set. Every string, nullable
 * number, nullable date and the Guid starts as null, and id starts at 0. Nothing here ties the
 * fields together: how int_company, the pricelist string or the project slots relate to other
 * records is left to whatever code reads and writes these objects.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// Imported_customer
	/// </summary>
	public partial class imported_customer
	{
		#region Model
		/// <summary>
		/// Non-nullable, so a fresh instance reports 0 rather than null until something assigns it.
		/// </summary>
		public int id { get; set; }
		public int?	int_company { get; set; }
		public string str_no { get; set; }
		public string str_corporateno { get; set; }
		public string str_assigner { get; set; }
		public string str_invoice_name { get; set; }
		public string str_invoice_address1 { get; set; }
		public string str_invoice_address2 { get; set; }
		public string str_invoice_postcode { get; set; }
		public string str_invoice_city { get; set; }
		public string str_invoice_phone { get; set; }
		public string str_pricelist { get; set; }
		public string str_invoice_mobile { get; set; }
		public string str_invoice_fax { get; set; }
		public string str_invoice_email { get; set; }
		public string str_comment { get; set; }
		/// <summary>
		/// Nullable DateTime with no DateTimeKind enforced; null means unset, and this class never
		/// fills or updates either timestamp itself.
		/// </summary>
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		public int?	int_buildservice { get; set; }
		public string str_discount_agreement { get; set; }
		public int?	int_nodelete { get; set; }
		public string str_paycond { get; set; }
		public string str_vatno { get; set; }
		public int?	int_einvoice_enabled { get; set; }
		public int?	int_inactive { get; set; }
		public Guid? guid_id { get; set; }
		public string str_electronic_reference { get; set; }
		public int?	int_project0 { get; set; }
		public int?	int_project1 { get; set; }
		public int?	int_project2 { get; set; }
		public string str_customer_category { get; set; }
		public int?	int_printoption_invoice { get; set; }
		public string str_customer_notes { get; set; }
		public string str_bookkeeping_template { get; set; }
		#endregion Model
	}
}
