/*
 * Holds one record with text fields, nullable int columns, two timestamps, and an image blob with
 * its content-type string.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class client
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public string str_corporateno { get; set; }
        public string str_mobile { get; set; }
        public string str_notes { get; set; }
        /// <summary>
        /// time_start and time_end are strings, unlike the DateTime? time_created and
        /// time_modified, so their type gives them no date validation.
        /// </summary>
        public string time_start { get; set; }
        public string time_end { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_office { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public string str_deletereason { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public byte[] bin_image { get; set; }
        public string str_image_contenttype { get; set; }
    }
}
