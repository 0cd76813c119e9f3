/*
 * Holds one weekday time window for a salesman and a category. Start and end are strings that
 * nothing here parses or checks.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_schedule
    {
        public int id { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_category { get; set; }
        public Nullable<int> int_weekday { get; set; }
        public string time_start { get; set; }
        public string time_end { get; set; }
    }
}
