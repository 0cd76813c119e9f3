/*
 * Holds one metadata_config row: group, field type, column and sort index as nullable ints, header
 * and parameter strings, and a free-text search switch.
 */
namespace JalraTor.EntityFramework
{
	/// <summary>
	/// metadata_config
	/// </summary>
	public partial class metadata_config
	{
		#region Model
        public int id { get; set; }
        public int? int_group { get; set; }
        public int? int_fieldtype { get; set; }
        public int? int_column { get; set; }
        public int? int_sortindex { get; set; }
        public string str_header { get; set; }
        public string str_parameter { get; set; }
        public int? int_freetextsearch { get; set; }
		#endregion Model

	}
}
