/*
 * A row with no id that holds a resource, a timestamp split into year through second, and a
 * non-nullable decimal count that defaults to 0.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_counterview
    {
        public Nullable<int> int_resourcetype { get; set; }
        public Nullable<int> int_resource { get; set; }
        public Nullable<System.DateTime> time_timestamp { get; set; }
        /// <summary>
        /// Typed as nullable int despite the str_ prefix, unlike the month-to-second fields, which
        /// are strings.
        /// </summary>
        public Nullable<int> str_year { get; set; }
        public string str_month { get; set; }
        public string str_day { get; set; }
        public string str_hour { get; set; }
        public string str_minute { get; set; }
        public string str_second { get; set; }
        public decimal dec_count { get; set; }
    }
}
