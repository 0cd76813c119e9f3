/*
 * Holds one menu entry: type, parent link, sort order, name, icon, access, target and badge
 * strings, with timestamps.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// menu
	/// </summary>
	public partial class menu
	{
		#region Model
		public int	id { get; set; }
		public int? int_type { get; set; }
		/// <summary>
		/// Nullable link; this class does not stop a row from naming itself or forming a loop with
		/// other rows.
		/// </summary>
		public int? int_parent { get; set; }
		public int? int_sort { get; set; }
		public string str_name { get; set; }
		public string str_icon { get; set; }
		public string str_access { get; set; }
		public string str_target { get; set; }
		public string str_menubadge { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		#endregion Model
	}
}
