/*
 * Holds one row of a named list attached to a schedule through int_schedule, with str_listname
 * naming the list and up to 29 text cells.
 */
namespace JalraTor.EntityFramework
{
	public class schedule_line
	{
		public int id { get; set; }
		public int? int_schedule { get; set; }
		public string str_listname { get; set; }
		/// <summary>
		/// Cells are positional from str_0 to str_28: a row with three values fills str_0, str_1
		/// and str_2 and leaves the rest null, and a 30th value has no slot.
		/// </summary>
		public string str_0 { get; set; }
		public string str_1 { get; set; }
		public string str_2 { get; set; }
		public string str_3 { get; set; }
		public string str_4 { get; set; }
		public string str_5 { get; set; }
		public string str_6 { get; set; }
		public string str_7 { get; set; }
		public string str_8 { get; set; }
		public string str_9 { get; set; }
		public string str_10 { get; set; }
		public string str_11 { get; set; }
		public string str_12 { get; set; }
		public string str_13 { get; set; }
		public string str_14 { get; set; }
		public string str_15 { get; set; }
		public string str_16 { get; set; }
		public string str_17 { get; set; }
		public string str_18 { get; set; }
		public string str_19 { get; set; }
		public string str_20 { get; set; }
		public string str_21 { get; set; }
		public string str_22 { get; set; }
		public string str_23 { get; set; }
		public string str_24 { get; set; }
		public string str_25 { get; set; }
		public string str_26 { get; set; }
		public string str_27 { get; set; }
		public string str_28 { get; set; }
	}
}
