/*
 * Holds one matter record: sender, reference, object, description, contact, site and invoice name
 * text, several nullable dates and integer links, a deleted flag and a hash string. There is no
 * logic, so closing, deadlines and deletion are only values that other code sets and reads.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// matter
	/// </summary>
	public partial class matter
	{
		#region Model
		public int	id { get; set; }
		public string str_sender { get; set; }
		public string str_reference { get; set; }
		public string str_object { get; set; }
		public string str_apartment { get; set; }
		public string str_description { get; set; }
		public DateTime? time_matter { get; set; }
		public string str_contactperson { get; set; }
		public string str_contactphone { get; set; }
		public string str_contactemail { get; set; }
		public string str_workingsite { get; set; }
		public string str_city { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		/// <summary>
		/// time_closed and time_deadline are nullable, so either one can be null on its own.
		/// </summary>
		public DateTime? time_closed { get; set; }
		public DateTime? time_deadline { get; set; }
		public int?	int_office { get; set; }
		public int?	int_company { get; set; }
		public int?	int_category { get; set; }
		public string str_comment { get; set; }
		public int?	int_type { get; set; }
		public int?	int_manager { get; set; }
		public int?	int_workorder { get; set; }
		public int?	int_status { get; set; }
		public string str_invoice_name { get; set; }
		public string str_no { get; set; }
		public int?	int_deleted { get; set; }
		/// <summary>
		/// Stored as given; this class never computes it from the other fields.
		/// </summary>
		public string str_hash { get; set; }
		#endregion Model

	}
}
