/*
 * Holds one position sample: decimal coordinates, heading, speed and temperature, timestamps,
 * device readings and int values named for resource, salesman and workorder. Every property except
 * id is nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps
    {
        public int id { get; set; }
        public Nullable<int> int_resource { get; set; }
        /// <summary>
        /// Decimal keeps coordinates as exact base-10 values, so stored degrees read back without
        /// binary floating-point rounding.
        /// </summary>
        public Nullable<decimal> dec_latitude { get; set; }
        public Nullable<decimal> dec_longitude { get; set; }
        public Nullable<System.DateTime> time_timestamp { get; set; }
        public Nullable<decimal> dec_heading { get; set; }
        public Nullable<decimal> dec_speed { get; set; }
        public Nullable<int> int_resourcetype { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_flags { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<int> int_processed { get; set; }
        /// <summary>
        /// time_received is a separate nullable value beside time_timestamp, and neither is derived
        /// from the other here.
        /// </summary>
        public Nullable<System.DateTime> time_received { get; set; }
        public Nullable<int> int_satellites { get; set; }
        public Nullable<int> int_gsmsignal { get; set; }
        public Nullable<int> int_voltage { get; set; }
        public Nullable<decimal> dec_temperature { get; set; }
        public string str_badge { get; set; }
        public Nullable<int> int_speedlimit { get; set; }
    }
}
