/*
 * Holds one message: author, flags, subject and body, sent and due times and a deleted flag, with
 * no behaviour.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// message
	/// </summary>
	public partial class message
	{
		#region Model
		public int id { get; set; }
		public int?	int_author { get; set; }
		public int?	int_flags { get; set; }
		public string str_subject { get; set; }
		public string str_message { get; set; }
		public DateTime? time_sent { get; set; }
		public DateTime? time_due { get; set; }
		public int?	int_deleted { get; set; }

		#endregion Model

	}
}
