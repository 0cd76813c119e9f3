/*
 * Holds one filter condition of a report: a property, an operator string, a raw value with its
 * display text, an int_group and an int_disabled flag.
 */
namespace JalraTor.EntityFramework
{
	public class report_condition
	{
		public int id { get; set; }
		public int? int_report { get; set; }
		public int? int_property { get; set; }
		public string str_operator { get; set; }
		public string str_value { get; set; }
		public string str_displayvalue { get; set; }
		public int? int_sessionid { get; set; }
		public int? int_group { get; set; }
		public int? int_disabled { get; set; }
	}
}
