/*
 * Carries one comment entry as settable properties without behavior: an id, nullable links and
 * type codes, a nullable date and the text.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class comment
    {
        public int id { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_reference { get; set; }
        public Nullable<int> int_type { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public string str_comment { get; set; }
        public Nullable<int> int_system { get; set; }
    }
}
