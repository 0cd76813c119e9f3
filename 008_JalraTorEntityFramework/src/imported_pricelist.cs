/*
 * Holds one imported_pricelist row: number, name and note strings with nullable company, flag and
 * Guid, and no constructor or checks.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// Imported_pricelist
	/// </summary>
	public partial class imported_pricelist
	{
		#region Model
        public int id { get; set; }
        public string str_no { get; set; }
        public string str_name { get; set; }
        public int? int_company { get; set; }
        public int? int_nodelete { get; set; }
        public Guid? guid_id { get; set; }
        public string str_note { get; set; }

		#endregion Model
	}
}
