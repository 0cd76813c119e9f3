/*
 * Holds text data in str_data tied to a resource by type and id, with a created time.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class serialinput
	{
		public int id { get; set; }
		public int? int_resourcetype { get; set; }
		public int? int_resource { get; set; }
		public string str_data { get; set; }
		public DateTime? time_created { get; set; }
	}
}
