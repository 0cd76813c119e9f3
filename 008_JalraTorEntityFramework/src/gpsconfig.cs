/*
 * Names one configuration and gives it an int_salesman value and nullable created and modified
 * times. It holds no logic.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gpsconfig
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
