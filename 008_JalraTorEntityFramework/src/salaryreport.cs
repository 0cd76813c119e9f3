/*
 * Holds a salary report header; time_period is a string while the created and modified stamps are
 * DateTime?.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class salaryreport
	{
		public int id { get; set; }
		public int? int_salesman { get; set; }
		public int? int_status { get; set; }
		public string time_period { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		public int? int_reporttype { get; set; }
		public int? int_nextattester { get; set; }
	}
}
