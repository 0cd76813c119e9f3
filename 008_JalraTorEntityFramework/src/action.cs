/*
 * Holds one named entry with display text, flags and timestamps, all as plain auto-properties.
 * Only id is non-nullable.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class action
    {
        public int id { get; set; }
        public string str_listname { get; set; }
        public string str_name { get; set; }
        public string str_icon { get; set; }
        public string str_displayname { get; set; }
        public string str_description { get; set; }
        public string str_access { get; set; }
        public Nullable<int> int_sort { get; set; }
        public Nullable<int> int_web { get; set; }
        public Nullable<int> int_mobile { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        /// <summary>
        /// str_onclick and str_appbrowserhref are stored as plain strings with no format or length
        /// check in this class, so any value, including null or empty, is accepted.
        /// </summary>
        public string str_onclick { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<int> int_appbrowser { get; set; }
        public string str_appbrowserhref { get; set; }
    }
}
