/*
 * Holds one event-log entry as settable properties with no logic. Every column except id is
 * nullable, so an absent value reads as null rather than zero or an empty string.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class eventlog
    {
        public int id { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<int> int_resourcetype { get; set; }
        public Nullable<int> int_resource { get; set; }
        public string str_eventtype { get; set; }
        public string str_eventtext { get; set; }
        public string str_metadata { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
    }
}
