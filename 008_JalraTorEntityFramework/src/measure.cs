/*
 * Holds one measure reading: resource type, resource and salesman ids, a timestamp, nullable
 * latitude, longitude and accuracy, a measure type with numeric and text values, a comment and a
 * deleted flag.
 */
using System;


namespace JalraTor.EntityFramework
{
	/// <summary>
	/// Measure
	/// </summary>
	public partial class measure
	{

		#region Model
        public int id { get; set; }
        public int? int_resourcetype { get; set; }
        public int? int_resource { get; set; }
        public int? int_salesman { get; set; }
        public DateTime? time_timestamp { get; set; }
        /// <summary>
        /// Coordinates are decimal?, so they keep exact base-10 digits, and null means no position
        /// was stored.
        /// </summary>
        public decimal? dec_latitude { get; set; }
        public decimal? dec_longitude { get; set; }
        public int? int_accuracy { get; set; }
        public int? int_measuretype { get; set; }
        public decimal? dec_value { get; set; }
        public string str_value { get; set; }
        public string str_comment { get; set; }
        public DateTime? time_created { get; set; }
        public DateTime? time_modified { get; set; }
        public int? int_deleted { get; set; }


		#endregion Model

	}
}
