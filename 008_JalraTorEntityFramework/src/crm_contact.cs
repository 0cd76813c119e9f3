/*
 * Stores one contact person of a crm record: name, position, two telephone numbers, mobile, email,
 * notes, address and city, with status, deletion flag and timestamps. It carries nine nullable
 * integer and nine text custom slots, named like the crm record's custom fields, and a group list
 * as a string. The partial class holds only settable properties.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class crm_contact
    {
        public int id { get; set; }
        /// <summary>
        /// Nullable link to the owning crm record; null leaves the contact without an owner on this
        /// object.
        /// </summary>
        public Nullable<int> int_crm { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public string str_name { get; set; }
        public string str_position { get; set; }
        public string str_telephone { get; set; }
        public string str_telephone2 { get; set; }
        public string str_mobile { get; set; }
        public string str_email { get; set; }
        public string str_notes { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        /// <summary>
        /// Group membership is kept as one string, which this class neither splits nor checks.
        /// </summary>
        public string str_grouplist { get; set; }
        public string str_address { get; set; }
        public string str_city { get; set; }
        public Nullable<int> int_custom1 { get; set; }
        public Nullable<int> int_custom2 { get; set; }
        public Nullable<int> int_custom3 { get; set; }
        public Nullable<int> int_custom4 { get; set; }
        public Nullable<int> int_custom5 { get; set; }
        public Nullable<int> int_custom6 { get; set; }
        public Nullable<int> int_custom7 { get; set; }
        public Nullable<int> int_custom8 { get; set; }
        public Nullable<int> int_custom9 { get; set; }
        public string str_customtext1 { get; set; }
        public string str_customtext2 { get; set; }
        public string str_customtext3 { get; set; }
        public string str_customtext4 { get; set; }
        public string str_customtext5 { get; set; }
        public string str_customtext6 { get; set; }
        public string str_customtext7 { get; set; }
        public string str_customtext8 { get; set; }
        public string str_customtext9 { get; set; }
    }
}
