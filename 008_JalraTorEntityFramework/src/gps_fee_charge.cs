/*
 * Holds a decimal charge amount tagged with int_gps_fee and int_weekdays. The start time is text
 * rather than a time type.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_fee_charge
    {
        public int id { get; set; }
        public Nullable<int> int_gps_fee { get; set; }
        public Nullable<int> int_weekdays { get; set; }
        public string str_starttime { get; set; }
        public Nullable<decimal> dec_charge { get; set; }
    }
}
