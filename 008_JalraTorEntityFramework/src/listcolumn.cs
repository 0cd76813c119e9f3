/*
 * Holds one listcolumn row with no logic: the list it belongs to, header, field, ordering, width,
 * CSS, access and content templates, plus nullable integer switches and timestamps. Any string may
 * be null, so code that renders from it must handle missing values.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// listcolumn
	/// </summary>
	public partial class listcolumn
	{
		#region Model
        public int id { get; set; }
        public string str_listname { get; set; }
        public string str_header { get; set; }
        public string str_field { get; set; }
        public string str_orderby { get; set; }
        /// <summary>
        /// Nullable; null differs from 0, and nothing here supplies a default width.
        /// </summary>
        public int? int_width { get; set; }
        public string str_cssclass { get; set; }
        public string str_cssstyle { get; set; }
        public int? int_sort { get; set; }
        public int? int_defaultsort { get; set; }
        public int? int_summary { get; set; }
        public string str_access { get; set; }
        public int? int_hidezero { get; set; }
        public string str_tagcontent { get; set; }
        public string str_customcontent { get; set; }
        /// <summary>
        /// These nullable int switches are plain numbers to this class, not booleans, so values
        /// other than 0 and 1 are stored as given.
        /// </summary>
        public int? int_formatcurrency { get; set; }
        public int? int_htmlonly { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }
        public string str_printfield { get; set; }
        public int? int_mobile { get; set; }
        public int? int_web { get; set; }
        public string str_titlecontent { get; set; }
        public string str_parameters { get; set; }

		#endregion Model

	}
}
