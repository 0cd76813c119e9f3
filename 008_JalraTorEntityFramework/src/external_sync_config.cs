/*
 * Holds one sync configuration row: identifiers, status, scheduling and resync fields, progress
 * counters and twenty free-form string parameters. Every property is settable with no validation,
 * and every one except id is nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class external_sync_config
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_resourcetype { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_activity { get; set; }
        public Nullable<System.DateTime> time_sync { get; set; }
        public string str_synckey { get; set; }
        /// <summary>
        /// The str_parameter fields are untyped text, so nothing here parses them into numbers or
        /// dates. Their declaration order is not numeric: 9 and 10 come after the time fields, and
        /// 11 through 20 come later still.
        /// </summary>
        public string str_parameter1 { get; set; }
        public Nullable<int> int_group { get; set; }
        public string str_name { get; set; }
        public string str_parameter2 { get; set; }
        public string str_parameter3 { get; set; }
        public string str_parameter4 { get; set; }
        public string str_parameter5 { get; set; }
        public string str_parameter6 { get; set; }
        public string str_parameter7 { get; set; }
        public string str_parameter8 { get; set; }
        public Nullable<int> int_priority { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<System.DateTime> time_lastrun { get; set; }
        public Nullable<int> int_interval { get; set; }
        /// <summary>
        /// time_startafter through time_resyncbefore are strings, not DateTime, so they carry
        /// whatever text format the store holds and get no date validation or time-zone handling
        /// here.
        /// </summary>
        public string time_startafter { get; set; }
        public string time_startbefore { get; set; }
        public string time_resyncafter { get; set; }
        public string time_resyncbefore { get; set; }
        public Nullable<int> int_resyncinterval { get; set; }
        public Nullable<System.DateTime> time_lastresync { get; set; }
        public string str_parameter9 { get; set; }
        public string str_parameter10 { get; set; }
        public Nullable<System.DateTime> time_lastruncompleted { get; set; }
        /// <summary>
        /// int_total_units and int_processed_units are separate nullable counts, and nothing here
        /// keeps processed at or below total. Any progress ratio must guard against a null or zero
        /// total, for example processed 5 over total 0.
        /// </summary>
        public Nullable<int> int_total_units { get; set; }
        public Nullable<int> int_processed_units { get; set; }
        public string str_parameter11 { get; set; }
        public Nullable<int> int_weekdays { get; set; }
        public string str_metadata { get; set; }
        public string str_parameter12 { get; set; }
        public string str_parameter13 { get; set; }
        public string str_parameter14 { get; set; }
        public string str_parameter15 { get; set; }
        public string str_parameter16 { get; set; }
        public string str_parameter17 { get; set; }
        public string str_parameter18 { get; set; }
        public string str_parameter19 { get; set; }
        public string str_parameter20 { get; set; }
        public string str_syncerror { get; set; }
    }
}
