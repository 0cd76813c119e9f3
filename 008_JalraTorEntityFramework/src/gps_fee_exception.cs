/*
 * Pairs an int_gps_fee value with one nullable exception date-time and nothing more.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_fee_exception
    {
        public int id { get; set; }
        public Nullable<int> int_gps_fee { get; set; }
        public Nullable<System.DateTime> time_exception { get; set; }
    }
}
