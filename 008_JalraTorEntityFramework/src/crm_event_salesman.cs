/*
 * Links one crm event to one salesman, with a session number, all as nullable integers.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class crm_event_salesman
    {
        public int id { get; set; }
        public Nullable<int> int_event { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<int> int_salesman { get; set; }
    }
}
