/*
 * Holds one imported_supplier row with no behaviour: identity numbers, payment account strings,
 * contact and address text, payment terms, a few nullable integer switches and timestamps. Every
 * string starts null and is stored as given, so trimming or format checks on values such as
 * str_organisation_number happen outside this class.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// Import - supplier
	/// </summary>
	public partial class imported_supplier
	{
		#region Model
        public int id { get; set; }
        public int? int_company { get; set; }
        public string str_organisation_number { get; set; }
        /// <summary>
        /// str_bgiro and str_pgiro are strings, so leading zeros and separators stay as entered.
        /// </summary>
        public string str_bgiro { get; set; }
        public string str_pgiro { get; set; }
        public string str_telephone { get; set; }
        public string str_telephone2 { get; set; }
        public string str_number { get; set; }
        public string str_name { get; set; }
        public string str_our_customer_number { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }
        public string str_mailing_address { get; set; }
        public string str_zipcode { get; set; }
        public string str_city { get; set; }
        /// <summary>
        /// This and str_termsofpayment are two separate strings; this class keeps both and never
        /// copies one into the other.
        /// </summary>
        public string str_code_of_terms_of_payment { get; set; }
        public int? int_ocr_supplier { get; set; }
        public string str_document { get; set; }
        public string str_mailing_address2 { get; set; }
        public string str_www { get; set; }
        public string str_email { get; set; }
        public string str_preacct { get; set; }
        public int? int_nodelete { get; set; }
        public string str_termsofpayment { get; set; }
        public int? int_inactive { get; set; }
        public Guid? guid_id { get; set; }

		#endregion Model

	}
}
