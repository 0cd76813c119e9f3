/*
 * Holds one summary row running from a start to a stop: gps ids, times, local times, addresses and
 * coordinates, plus distance, odometer readings, charge values and display fields such as date and
 * weekday. Every property is settable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_summary
    {
        public int id { get; set; }
        public Nullable<int> int_resourcetype { get; set; }
        public Nullable<int> int_resource { get; set; }
        public Nullable<int> int_gps_start { get; set; }
        public Nullable<int> int_gps_stop { get; set; }
        public Nullable<System.DateTime> time_start { get; set; }
        public Nullable<System.DateTime> time_stop { get; set; }
        public string str_address_start { get; set; }
        public string str_address_stop { get; set; }
        public Nullable<decimal> dec_distance { get; set; }
        public Nullable<int> int_odometer { get; set; }
        public Nullable<int> int_category { get; set; }
        public string str_comment { get; set; }
        public Nullable<decimal> dec_latitude_start { get; set; }
        public Nullable<decimal> dec_longitude_start { get; set; }
        public Nullable<decimal> dec_latitude_stop { get; set; }
        public Nullable<decimal> dec_longitude_stop { get; set; }
        public Nullable<int> int_salesman { get; set; }
        /// <summary>
        /// str_duration, time_date, time_starttime, time_stoptime and str_weekday are text, so they
        /// can disagree with time_start and time_stop unless whoever writes them keeps them in
        /// step.
        /// </summary>
        public string str_duration { get; set; }
        public Nullable<decimal> dec_rounddistance { get; set; }
        public Nullable<System.DateTime> time_local_start { get; set; }
        public Nullable<System.DateTime> time_local_stop { get; set; }
        /// <summary>
        /// int_odometer and int_odometer_after are separate nullable ints, so a distance taken from
        /// them must handle either one being null.
        /// </summary>
        public Nullable<int> int_odometer_after { get; set; }
        public string time_date { get; set; }
        public Nullable<int> int_avgspeed { get; set; }
        public string time_starttime { get; set; }
        public string time_stoptime { get; set; }
        public string str_weekday { get; set; }
        public Nullable<int> int_joinreference { get; set; }
        /// <summary>
        /// The custom address fields are separate properties beside str_address_start and
        /// str_address_stop, and nothing here prefers one over the other.
        /// </summary>
        public string str_address_start_custom { get; set; }
        public string str_address_stop_custom { get; set; }
        public Nullable<int> int_joined { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<int> int_processed_fee { get; set; }
        public Nullable<decimal> dec_charge { get; set; }
    }
}
