/*
 * Holds one imported_profitcentre row: code and name strings with company, nullable timestamps, a
 * flag and a Guid, all stored unchanged.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// Imported_profitcentre
	/// </summary>
	public partial class imported_profitcentre
	{
		#region Model
        public int id { get; set; }
        public int? int_company { get; set; }
        public string str_code { get; set; }
        public string str_name { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }
        public int? int_nodelete { get; set; }
        public Guid? guid_id { get; set; }
		#endregion Model
	}
}
