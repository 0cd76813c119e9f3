/*
 * Holds one run entry of a schedule, keyed to it by int_schedule, with run, activity and executed
 * times, a status, and a resource type and id.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class schedule_history
	{
		public int id { get; set; }
		public int? int_schedule { get; set; }
		public DateTime? time_run { get; set; }
		public DateTime? time_activity { get; set; }
		public int? int_run { get; set; }
		public int? int_status { get; set; }
		public int? int_resourcetype { get; set; }
		public int? int_resourceid { get; set; }
		public DateTime? time_executed { get; set; }
	}
}
