/*
 * Holds one imported contact: customer number, name, phones, email, notes and timestamps, with
 * int_contactid and guid_id as separate optional identifiers.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class imported_contact
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_contactid { get; set; }
        public string str_customer_number { get; set; }
        public string str_name { get; set; }
        /// <summary>
        /// The three phone fields are independent strings, and none is required, so any or all of
        /// them may be null.
        /// </summary>
        public string str_telephone { get; set; }
        public string str_telephone2 { get; set; }
        public string str_mobilephone { get; set; }
        public string str_email { get; set; }
        public string str_notes { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_nodelete { get; set; }
        public Nullable<System.Guid> guid_id { get; set; }
    }
}
