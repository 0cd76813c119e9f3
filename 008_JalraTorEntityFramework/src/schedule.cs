/*
 * Holds a schedule header with name, comment, type, category, owner, run counter, flags, group and
 * an int_deleted flag beside created and modified stamps; schedule_history, schedule_interval and
 * schedule_line each carry an int_schedule value pointing back to such an id.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class schedule
	{
		public int id { get; set; }
		public string str_name { get; set; }
		public string str_comment { get; set; }
		public int? int_type { get; set; }
		public int? int_category { get; set; }
		public int? int_salesman { get; set; }
		public int? int_run { get; set; }
		public int? int_flags { get; set; }
		public int? int_deleted { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		public string str_freetextsearch { get; set; }
		public int? int_group { get; set; }
	}
}
