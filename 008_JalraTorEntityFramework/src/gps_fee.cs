/*
 * Names one fee and gives it a nullable daily maximum charge and a threshold window length in
 * minutes.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_fee
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public Nullable<decimal> dec_daily_maxcharge { get; set; }
        public Nullable<int> int_tresholdwindow_minutes { get; set; }
    }
}
