/*
 * Represents one event on a crm record: type, status, a linked contact with copied name, phone and
 * email, a description, its date and a reminder, a deletion flag and timestamps. Nine integer and
 * nine text custom slots follow, along with string lists of salesmen and categories, in the same
 * pattern crm and crm_contact use.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class crm_event
    {
        public int id { get; set; }
        public Nullable<int> int_crm { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<int> int_type { get; set; }
        public Nullable<int> int_status { get; set; }
        /// <summary>
        /// The contact is both linked by id and copied as name, phone and email text; this class
        /// does not keep the two in step.
        /// </summary>
        public Nullable<int> int_contact { get; set; }
        public string str_contactname { get; set; }
        public string str_contactphone { get; set; }
        public string str_contactemail { get; set; }
        public string str_description { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        /// <summary>
        /// time_reminder is a string while time_date is a nullable DateTime, so only the date has a
        /// typed value here.
        /// </summary>
        public string time_reminder { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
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
        public string str_salesmanlist { get; set; }
        public string str_categorylist { get; set; }
    }
}
