/*
 * Holds one column choice of a report, tied to it through int_report and to a session through
 * int_sessionid, with sort, order, grouping, top and display-name settings.
 */
namespace JalraTor.EntityFramework
{
	public class report_column
	{
		public int id { get; set; }
		public int? int_report { get; set; }
		public int? int_sessionid { get; set; }
		public int? int_property { get; set; }
		public int? int_sortindex { get; set; }
		public int? int_orderby { get; set; }
		public string str_groupby { get; set; }
		public string str_customdisplayname { get; set; }
		public int? int_top { get; set; }
	}
}
