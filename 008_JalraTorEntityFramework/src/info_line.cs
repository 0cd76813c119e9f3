/*
 * Holds one info_line row: nullable int_info and int_sessionid links, a type, a sort order and a
 * content string, plus nullable timestamps.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// info_line
	/// </summary>
	public partial class info_line
	{
		#region Model
        public int id { get; set; }
        public int? int_info { get; set; }
        public int? int_sessionid { get; set; }
        public int? int_type { get; set; }
        public int? int_sort { get; set; }
        public string str_content { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }

		#endregion Model
	}
}
