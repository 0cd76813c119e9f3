/*
 * Holds a named service entry with version and type strings, a group, an int_update value and its
 * time_update stamp.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class service
	{
		public int id { get; set; }
		public string str_name { get; set; }
		public string str_version { get; set; }
		public string str_type { get; set; }
		public int? int_group { get; set; }
		public int? int_update { get; set; }
		public DateTime? time_update { get; set; }
	}
}
