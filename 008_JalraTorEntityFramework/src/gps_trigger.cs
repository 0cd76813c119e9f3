/*
 * Holds one trigger, tagged with salesman, unit and vehicle values, whose condition and action are
 * XML stored as raw strings that nothing here parses or validates.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_trigger
    {
        public int id { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_gpsunit { get; set; }
        public Nullable<int> int_vehicle { get; set; }
        public string str_xmlcondition { get; set; }
        public string str_xmlaction { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
