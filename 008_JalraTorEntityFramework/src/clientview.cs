/*
 * Holds one client record as public get/set auto-properties with no logic of its own. The class is
 * partial, so another declaration may add members. Start and end times are strings, while created
 * and modified are nullable DateTime values.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class clientview
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public string str_corporateno { get; set; }
        public string str_mobile { get; set; }
        public string str_notes { get; set; }
        public string time_start { get; set; }
        public string time_end { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_office { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public string str_deletereason { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public byte[] bin_image { get; set; }
        public string str_image_contenttype { get; set; }
        /// <summary>
        /// Unlike the nullable ints above, this is a plain int, so an unset status reads as 0.
        /// </summary>
        public int int_status { get; set; }
    }
}
