/*
 * Links a message and a salesman by nullable ids, with a nullable read time and a deleted flag.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// message_recipient
	/// </summary>
	public partial class message_recipient
	{
		#region Model
		public int id { get; set; }
		public int?	int_message { get; set; }
		public int?	int_salesman { get; set; }
		public DateTime? time_read { get; set; }
		public int?	int_deleted { get; set; }
		#endregion Model
	}
}
