/*
 * Holds contact, address and invoice-address strings plus several byte-sized flags and year
 * strings for one record, as plain settable properties. The invoice address lines are separate
 * members from the main address and are not filled from it here.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class certificateissuer
    {
        public int id { get; set; }
        public string str_firstname { get; set; }
        public string str_lastname { get; set; }
        public string str_corporateno { get; set; }
        public string str_company { get; set; }
        public string str_address1 { get; set; }
        public string str_address2 { get; set; }
        public string str_postcode { get; set; }
        public string str_city { get; set; }
        public string str_invoice_address1 { get; set; }
        public string str_invoice_address2 { get; set; }
        public string str_invoice_postcode { get; set; }
        public string str_invoice_city { get; set; }
        public string str_phone { get; set; }
        public string str_mobile { get; set; }
        public string str_fax { get; set; }
        public string str_email { get; set; }
        /// <summary>
        /// These Nullable&lt;byte&gt; members hold 0 to 255 or null. Each has a matching _year
        /// string that is set and read independently.
        /// </summary>
        public Nullable<byte> int_handledarutbildning_gammal { get; set; }
        public string str_handledarutbildning_gammal_year { get; set; }
        public Nullable<byte> int_srybasutbildning { get; set; }
        public string str_srybasutbildning_year { get; set; }
        public Nullable<byte> int_handledarutbildning_ny { get; set; }
        public string str_handledarutbildning_ny_year { get; set; }
        /// <summary>
        /// These two _year strings have no byte member beside them.
        /// </summary>
        public string str_tidigarefortbildningar_year { get; set; }
        public string str_senastefortbildningen_year { get; set; }
        /// <summary>
        /// int_active is also a byte?, so assigning an int needs an explicit cast, and values above
        /// 255 do not fit.
        /// </summary>
        public Nullable<byte> int_active { get; set; }
        public string str_comment { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
