/*
 * Holds one external sync record as plain properties, and nothing here enforces any rule about
 * attempts, errors, retries or the order of its timestamps.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class external_sync
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_data { get; set; }
        public Nullable<int> int_objecttype { get; set; }
        public Nullable<int> int_task { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public string str_updateid { get; set; }
        public Nullable<int> int_salesman { get; set; }
        /// <summary>
        /// Despite its prefix this property is typed string, so it holds text and compares as text,
        /// not as a number.
        /// </summary>
        public string int_writebackid { get; set; }
        public Nullable<int> int_noretry { get; set; }
        public Nullable<int> int_external_sync_config { get; set; }
        public Nullable<int> int_attempts { get; set; }
        public string str_error { get; set; }
        public Nullable<System.DateTime> time_executed { get; set; }
        public Nullable<System.DateTime> time_completed { get; set; }
        public string str_debugdata { get; set; }
        public Nullable<int> int_readback { get; set; }
    }
}
