/*
 * Holds a nullable decimal fund amount tagged with int_salesman and int_category values.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gps_fund
    {
        public int id { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_category { get; set; }
        public Nullable<decimal> dec_fund { get; set; }
    }
}
