/*
 * Pairs an email address with a salesman link and a nullable count.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class email
    {
        public int id { get; set; }
        public string str_email { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_count { get; set; }
    }
}
