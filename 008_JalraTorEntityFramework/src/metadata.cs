/*
 * Holds one metadata value as a string, with nullable int_metadata_config, int_resourcetype and
 * int_resource ids and no logic.
 */
namespace JalraTor.EntityFramework
{
	/// <summary>
	/// metadata
	/// </summary>
	public partial class metadata
	{

		#region Model
        public int id { get; set; }
        public int? int_metadata_config { get; set; }
        public int? int_resourcetype { get; set; }
        public int? int_resource { get; set; }
        public string str_value { get; set; }
		#endregion Model

	}
}
