/*
 * Counts denied logins per ip string, with a nullable count, created and modified timestamps, and
 * no logic of its own.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class denied_login
    {
        public int id { get; set; }
        public string str_ip { get; set; }
        public Nullable<int> int_count { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
