/*
 * Holds a record on a resource chosen by int_resourcetype and int_resource, with optional
 * int_parent and int_schedule_interval links. Start and end appear twice, as time_start/time_end
 * and str_start/str_end, and all four are strings, so any ordering must parse them.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class scheme
	{
		public int id { get; set; }
		public int? int_resourcetype { get; set; }
		public int? int_resource { get; set; }
		public int? int_parent { get; set; }
		public string time_start { get; set; }
		public string time_end { get; set; }
		public string str_comment { get; set; }
		public int? int_schedule_interval { get; set; }
		public int? int_deleted { get; set; }
		public int? int_category { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		public int? int_serial { get; set; }
		public string str_exchangeid { get; set; }
		public int? int_sessionid { get; set; }
		public string str_start { get; set; }
		public string str_end { get; set; }
		public int? int_tab { get; set; }
		public int? int_notified { get; set; }
	}
}
