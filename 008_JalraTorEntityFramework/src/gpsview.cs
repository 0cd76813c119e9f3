/*
 * Repeats every gps property with the same names and types, then adds a local timestamp and three
 * input values, so a gps row's fields copy across one to one.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gpsview
    {
        public int id { get; set; }
        public Nullable<int> int_resource { get; set; }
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
        public Nullable<System.DateTime> time_received { get; set; }
        public Nullable<int> int_satellites { get; set; }
        public Nullable<int> int_gsmsignal { get; set; }
        public Nullable<int> int_voltage { get; set; }
        public Nullable<decimal> dec_temperature { get; set; }
        public string str_badge { get; set; }
        /// <summary>
        /// This is kept apart from time_timestamp, and this class does no conversion between the
        /// two.
        /// </summary>
        public Nullable<System.DateTime> time_localtimestamp { get; set; }
        /// <summary>
        /// int_input1 to int_input3 are nullable, so an absent input reads as null, which differs
        /// from 0.
        /// </summary>
        public Nullable<int> int_input1 { get; set; }
        public Nullable<int> int_input2 { get; set; }
        public Nullable<int> int_input3 { get; set; }
    }
}
