/*
 * Names one holiday with its date and its created and modified times, each a nullable DateTime.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class holiday
    {
        public int id { get; set; }
        public string str_holidayname { get; set; }
        public Nullable<System.DateTime> time_holidaydate { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
