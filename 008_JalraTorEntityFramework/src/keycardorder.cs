/*
 * Holds one keycardorder record tying a keycard id to an issuer, a receiver, out, due and return
 * times, and signature fields, with no logic.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// keycardorder
	/// </summary>
	public partial class keycardorder
	{
		#region Model
            public int id { get; set; }
            public int?	int_keycard { get; set; }
            public int?	int_returnedto { get; set; }
            public int?	int_issuer { get; set; }
            public string str_receiver { get; set; }
            public string str_receiverphone { get; set; }
            public DateTime? time_out { get; set; }
            /// <summary>
            /// time_in is a string while time_out and time_due are DateTime?, so a return time must
            /// be parsed before it can be compared with them.
            /// </summary>
            public string time_in { get; set; }
            public DateTime? time_created { get; set; }
            public DateTime? time_modified { get; set; }
            public int?	int_salesman { get; set; }
            public int?	int_workorder { get; set; }
            public DateTime? time_due { get; set; }
            /// <summary>
            /// bin_signature and bin_signdata are typed as string, so whatever they hold is kept as
            /// text.
            /// </summary>
            public string bin_signature { get; set; }
            public string bin_signdata { get; set; }

		#endregion Model

	}
}
