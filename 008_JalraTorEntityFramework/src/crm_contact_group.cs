/*
 * Links a contact to a group with a session number. int_group is declared as string, so it holds
 * text, not an integer.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class crm_contact_group
    {
        public int id { get; set; }
        public Nullable<int> int_contact { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public string int_group { get; set; }
    }
}
