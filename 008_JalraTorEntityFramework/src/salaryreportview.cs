/*
 * Has every property of salaryreport with the same names and types, plus the strings time_start
 * and time_interval, so a salaryreport can be filled from it by copying matching names.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class salaryreportview
	{
		public int id { get; set; }
		public int? int_salesman { get; set; }
		public int? int_status { get; set; }
		public string time_period { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		public int? int_reporttype { get; set; }
		public string time_start { get; set; }
		public string time_interval { get; set; }
		public int? int_nextattester { get; set; }
	}
}
