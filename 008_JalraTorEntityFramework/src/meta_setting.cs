/*
 * Holds one meta_setting row: property name and value as strings, a field type, a description and
 * timestamps; the value is neither typed nor parsed here.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// meta_setting
	/// </summary>
	public partial class meta_setting
	{

		#region Model
        public int id { get; set; }
        public string str_property { get; set; }
        public string str_value { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }
        public int? int_fieldtype { get; set; }
        public string str_description { get; set; }
		#endregion Model
	}
}
