/*
 * Stores one query text with an optional execution time, and both can be null.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class failed_query
    {
        public int id { get; set; }
        public string str_query { get; set; }
        public Nullable<System.DateTime> time_executed { get; set; }
    }
}
