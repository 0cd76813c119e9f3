/*
 * Holds link fields as public get/set auto-properties with no logic. Only id is non-nullable, so a
 * fresh instance has id 0 and everything else null.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class access_link
    {
        public int id { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_accessgroup { get; set; }
        public Nullable<int> int_property { get; set; }
        public Nullable<int> int_resource { get; set; }
        /// <summary>
        /// time_start and time_end are independent nullable values. Nothing here requires one to
        /// come before the other or both to be set.
        /// </summary>
        public Nullable<System.DateTime> time_start { get; set; }
        public Nullable<System.DateTime> time_end { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<int> int_security_low { get; set; }
        public Nullable<int> int_security_high { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
