/*
 * Holds one record with nullable int columns, a nullable date, two timestamps and three strings.
 * Only id is non-nullable, and no member is computed from another.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class attest
    {
        public int id { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_delegate { get; set; }
        public Nullable<int> int_reference { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_type { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_auto { get; set; }
        public string str_email { get; set; }
        /// <summary>
        /// str_hash is stored as a plain string, and this class neither computes nor checks it.
        /// </summary>
        public string str_hash { get; set; }
    }
}
