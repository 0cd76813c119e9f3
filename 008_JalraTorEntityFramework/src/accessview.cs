/*
 * Has the same members as accessgroupview except int_salesman in place of int_accessgroup. It is
 * declared separately with no shared base, so a change to one class does not carry over to the
 * other. It has no id member.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class accessview
    {
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_property { get; set; }
        public Nullable<int> int_resource { get; set; }
        public string str_property { get; set; }
        public string str_resource { get; set; }
        public Nullable<System.DateTime> time_start { get; set; }
        public Nullable<System.DateTime> time_end { get; set; }
        public Nullable<int> int_security_low { get; set; }
        public Nullable<int> int_security_high { get; set; }
    }
}
