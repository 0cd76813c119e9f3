/*
 * Describes one numbered waypoint tagged with int_gps_fee, with name, direction, lane, coordinates
 * and checkpoint grouping. Every property except id is nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_fee_waypoint
    {
        public int id { get; set; }
        public Nullable<int> int_gps_fee { get; set; }
        public Nullable<int> int_number { get; set; }
        public string str_name { get; set; }
        public string str_direction { get; set; }
        /// <summary>
        /// Heading appears twice, as text in str_heading and as a number in int_heading, and the
        /// class keeps no link between the two.
        /// </summary>
        public string str_heading { get; set; }
        public string str_cpid { get; set; }
        public Nullable<int> int_lane { get; set; }
        public Nullable<decimal> dec_latitude { get; set; }
        public Nullable<decimal> dec_longitude { get; set; }
        public Nullable<int> int_heading { get; set; }
        public Nullable<int> int_checkpoint_group { get; set; }
        public Nullable<int> int_checkpoint_tresholdwindow_minutes { get; set; }
    }
}
