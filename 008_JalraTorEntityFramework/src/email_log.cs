/*
 * Logs one email: subject, html and text bodies, sender, an external id, timestamps for created,
 * modified and sent, and an error code and text.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class email_log
    {
        public int id { get; set; }
        public string str_subject { get; set; }
        public string str_html { get; set; }
        public string str_text { get; set; }
        public string str_from { get; set; }
        public string str_external_id { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<System.DateTime> time_sent { get; set; }
        /// <summary>
        /// Declared as a nullable bool despite the int_ prefix, so it holds true, false or null.
        /// </summary>
        public Nullable<bool> int_draft_state { get; set; }
        public Nullable<int> int_error_code { get; set; }
        public string str_error { get; set; }
    }
}
