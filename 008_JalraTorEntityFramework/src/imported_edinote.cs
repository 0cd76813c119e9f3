/*
 * Holds one imported_edinote record: supplier name, reference and order strings, a date,
 * timestamps, a status and several nullable integer links, all stored as given with no validation
 * or behaviour.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// Imported_edinote
	/// </summary>
	public partial class imported_edinote
	{

		#region Model
        public int id { get; set; }
        public int? int_company { get; set; }
        public string str_suppliername { get; set; }
        public DateTime? time_date { get; set; }
        public string str_reference { get; set; }
        public string str_ordermarking { get; set; }
        public string str_ordernumber { get; set; }
        public DateTime? time_created { get; set; }
        /// <summary>
        /// int_resourcetype and int_resource are separate nullable ints, and nothing in this class
        /// checks that they are set together.
        /// </summary>
        public int? int_resourcetype { get; set; }
        public int? int_resource { get; set; }
        public int? int_salesman { get; set; }
        public DateTime? time_imported { get; set; }
        public int? int_status { get; set; }
        public int? int_supplier { get; set; }
        public int? int_workorder { get; set; }
        /// <summary>
        /// Three independent nullable project slots, so any one of them can be null while the
        /// others hold values.
        /// </summary>
        public int? int_project0 { get; set; }
        public int? int_project1 { get; set; }
        public int? int_project2 { get; set; }

		#endregion Model

	}
}
