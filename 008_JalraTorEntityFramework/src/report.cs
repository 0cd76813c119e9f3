/*
 * Holds one report record: a name, script and query text, the owning int_salesman, nullable
 * requested, executed and completed timestamps, and result figures int_rows, int_cols and
 * int_size, with int_parent for a link to another record.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class report
	{
		public int id { get; set; }
		public string str_name { get; set; }
		public string str_script { get; set; }
		public string str_query { get; set; }
		public int? int_salesman { get; set; }
		public DateTime? time_requested { get; set; }
		public DateTime? time_executed { get; set; }
		public DateTime? time_completed { get; set; }
		public int? int_notified { get; set; }
		public int? int_status { get; set; }
		public int? int_rows { get; set; }
		public int? int_size { get; set; }
		public string str_folder { get; set; }
		public int? int_deleted { get; set; }
		public int? int_cols { get; set; }
		public int? int_schedule_history { get; set; }
		public int? int_postprocess { get; set; }
		public int? int_parent { get; set; }
		public string str_name_origin { get; set; }
	}
}
