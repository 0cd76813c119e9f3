/*
 * Pairs int_gpsunit and int_gpsconfig values with a status and separate created and executed
 * times, all nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gpsconfig_gpsunit
    {
        public int id { get; set; }
        public Nullable<int> int_gpsunit { get; set; }
        public Nullable<int> int_gpsconfig { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_executed { get; set; }
    }
}
