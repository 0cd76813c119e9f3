/*
 * Holds one log entry: session and salesman ids, script name, details, a subject table name with a
 * subject id, and a nullable timestamp.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// log
	/// </summary>
	public partial class log
	{
		#region Model
        public int id { get; set; }
        public int? int_sessionid { get; set; }
        public int? int_salesman { get; set; }
        public string str_scriptname { get; set; }
        public string str_details { get; set; }
        public string str_subjecttable { get; set; }
        public int? int_subjectid { get; set; }
        public DateTime? time_timestamp { get; set; }

		#endregion Model
	}
}
