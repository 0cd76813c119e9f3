/*
 * Records one passage: position, heading, speed, two timestamps and several charge figures, stored
 * next to copies of fee and checkpoint settings. Every property except id is nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_fee_passage
    {
        public int id { get; set; }
        public Nullable<int> int_gps_fee { get; set; }
        public Nullable<int> int_resourcetype { get; set; }
        public Nullable<int> int_resource { get; set; }
        public Nullable<int> int_gps_fee_waypoint { get; set; }
        public string str_name { get; set; }
        public Nullable<int> int_category { get; set; }
        public Nullable<decimal> dec_latitude { get; set; }
        public Nullable<decimal> dec_longitude { get; set; }
        public Nullable<decimal> dec_heading { get; set; }
        public Nullable<decimal> dec_speed { get; set; }
        public Nullable<System.DateTime> time_timestamp { get; set; }
        public Nullable<System.DateTime> time_local_timestamp { get; set; }
        public Nullable<decimal> dec_charge { get; set; }
        /// <summary>
        /// This is a nullable long, wider than the int values elsewhere, so assigning it to an int
        /// needs an explicit cast, which overflows above Int32.MaxValue.
        /// </summary>
        public Nullable<long> int_gps { get; set; }
        public Nullable<int> int_gps_summary { get; set; }
        /// <summary>
        /// dec_daily_maxcharge and int_tresholdwindow_minutes match gps_fee's fields by name and
        /// type, so values can be assigned across without conversion.
        /// </summary>
        public Nullable<decimal> dec_daily_maxcharge { get; set; }
        public Nullable<decimal> dec_daily_charge_accumulated { get; set; }
        public Nullable<decimal> dec_charge_limited { get; set; }
        public Nullable<int> int_tresholdwindow_minutes { get; set; }
        public Nullable<int> int_checkpoint_group { get; set; }
        public Nullable<int> int_checkpoint_tresholdwindow_minutes { get; set; }
        public Nullable<decimal> dec_charge_checkpoint { get; set; }
    }
}
