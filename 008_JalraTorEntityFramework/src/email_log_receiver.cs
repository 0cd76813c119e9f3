/*
 * Tracks one receiver of an email_log, with a status, error text and code, a receiver type and a
 * modified time.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class email_log_receiver
    {
        public int id { get; set; }
        public int int_email_log_id { get; set; }
        public string str_receiver { get; set; }
        /// <summary>
        /// Plain int, so an unset status reads as 0.
        /// </summary>
        public int int_status { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_error { get; set; }
        public Nullable<int> int_receiver_type { get; set; }
        public Nullable<int> int_error_code { get; set; }
    }
}
