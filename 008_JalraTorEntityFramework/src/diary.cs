/*
 * Holds one diary entry for a work order as settable properties: a nullable date, its text, the
 * salesman link, and created and modified timestamps.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class diary
    {
        public int id { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public string str_text { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
