/*
 * Holds one imported_project row with no behaviour: mostly free text for project, customer,
 * contact and note fields, plus a closed flag, timestamps and a Guid. The beginning, end and
 * closure dates are strings while time_created and time_modified are DateTime?, so callers handle
 * the two kinds of date differently.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// Imported_project
	/// </summary>
	public partial class imported_project
	{
		#region Model
        public int id { get; set; }
        public int? int_company { get; set; }
        public string str_code_of_project { get; set; }
        public string str_name { get; set; }
        /// <summary>
        /// Strings, not DateTime, so null, empty or oddly formatted dates are accepted as is; any
        /// comparison must parse first, since string order matches date order only when the format
        /// puts the largest unit first.
        /// </summary>
        public string str_date_of_beginning { get; set; }
        public string str_date_of_end { get; set; }
        public string str_date_of_closure { get; set; }
        public string str_responsible_of_project { get; set; }
        public string str_customer_number { get; set; }
        public string str_customer_name { get; set; }
        public string str_our_order_number { get; set; }
        public string str_customer_order_number { get; set; }
        public string str_customer_reference_name { get; set; }
        public string str_telephone { get; set; }
        public string str_fax { get; set; }
        public string str_note_about_workplace { get; set; }
        /// <summary>
        /// The workplace notes and four numbered notes are independent strings with no length limit
        /// set in this class.
        /// </summary>
        public string str_note_about_workplace2 { get; set; }
        public string str_note1 { get; set; }
        public string str_note2 { get; set; }
        public string str_note3 { get; set; }
        public string str_note4 { get; set; }
        public string str_chart_of_accounts_type { get; set; }
        public int? int_closed { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }
        public int? int_nodelete { get; set; }
        public Guid? guid_id { get; set; }

		#endregion Model

	}
}
