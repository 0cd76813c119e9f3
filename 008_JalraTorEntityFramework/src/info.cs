/*
 * Holds one info record: sort order, name, access and icon strings, a hidden flag and nullable
 * timestamps, with no logic.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// info
	/// </summary>
	public partial class info
	{
		#region Model
        public int id { get; set; }
        public int? int_sort { get; set; }
        public string str_name { get; set; }
        public string str_access { get; set; }
        public string str_icon { get; set; }
        public int? int_hidden { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }

		#endregion Model

	}
}
