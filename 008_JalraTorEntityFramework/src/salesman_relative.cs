/*
 * Holds one related person of a salesman record, linked through int_salesman, with a separate
 * int_creator reference, free-text contact and relation fields, and created and modified stamps.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class salesman_relative
	{
		public int id { get; set; }
		public int? int_salesman { get; set; }
		public int? int_creator { get; set; }
		public string str_name { get; set; }
		public string str_address { get; set; }
		public string str_phone { get; set; }
		public string str_email { get; set; }
		public string str_relation { get; set; }
		public string str_comment { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
	}
}
