/*
 * Holds one keycard record with no behaviour: number, tag number, name, description and location
 * strings, nullable integer links and flags, timestamps, and out and in message strings. Values
 * are stored unchanged, and every nullable member starts as null.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// keycard
	/// </summary>
	public partial class keycard
	{
		#region Model
            public int id { get; set; }
            public string str_no { get; set; }
            public string str_tagno { get; set; }
            /// <summary>
            /// Nullable int that this class does not restrict to any set of values.
            /// </summary>
            public int? int_keytype { get; set; }
            public string str_name { get; set; }
            public int? int_creator { get; set; }
            public string str_description { get; set; }
            public int? int_office { get; set; }
            public DateTime? time_created { get; set; }
            public DateTime? time_modified { get; set; }
            /// <summary>
            /// int_deleted and int_discontinued are separate nullable ints, so null, 0 and other
            /// values are all possible, and setting them removes nothing by itself.
            /// </summary>
            public int? int_deleted { get; set; }
            public string str_location { get; set; }
            public int? int_project0 { get; set; }
            public int? int_project1 { get; set; }
            public int? int_project2 { get; set; }
            public int? int_discontinued { get; set; }
            public int? int_company { get; set; }
            public int? int_vehicle { get; set; }
            public int? int_orderdue { get; set; }
            public int? int_category { get; set; }
            /// <summary>
            /// int_cabinet and int_position are independent; this class does not require a position
            /// to come with a cabinet.
            /// </summary>
            public int? int_cabinet { get; set; }
            public int? int_position { get; set; }
            public string str_outmessage { get; set; }
            public string str_inmessage { get; set; }
		#endregion Model
	}
}
