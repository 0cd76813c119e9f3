/*
 * Holds one record's values in settable properties and contains no logic; apart from id and the
 * str_no string, every property is nullable, so null marks an unset value.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class project_customer
	{
		public int id { get; set; }
		public int? int_company { get; set; }
		public string str_no { get; set; }
		public int? int_project0 { get; set; }
		public int? int_project1 { get; set; }
		public int? int_project2 { get; set; }
		public int? int_salesman { get; set; }
		public DateTime? time_created { get; set; }
	}
}
