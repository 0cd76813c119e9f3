/*
 * Holds one imported_salarycode row: code, description and unit strings with nullable integer
 * flags and an optional Guid; unlike most classes beside it, it has no company field.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// imported_salarycode
	/// </summary>
	public partial class imported_salarycode
	{
		#region Model
        public int id { get; set; }
        public string str_code { get; set; }
        public string str_description { get; set; }
        public int? int_nodelete { get; set; }
        public int? int_regulartime { get; set; }
        public Guid? guid_id { get; set; }
        public string str_unit { get; set; }

		#endregion Model
	}
}
