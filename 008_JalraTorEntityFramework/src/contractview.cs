/*
 * Repeats every property of contract under the same names and types, except str_metaxml, which it
 * lacks. Like contract, it is a partial class of settable properties with no logic. Copying any
 * shared field between the two therefore needs no type conversion.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class contractview
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_header { get; set; }
        public string str_text { get; set; }
        public string str_customer { get; set; }
        public string str_mailsubject { get; set; }
        public string str_mailbody { get; set; }
        public Nullable<int> int_status { get; set; }
        public string time_date { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public string time_start { get; set; }
        public string time_end { get; set; }
        public Nullable<int> int_contracttype { get; set; }
        public string str_number { get; set; }
        public Nullable<int> int_contract_months { get; set; }
        public Nullable<int> int_notice { get; set; }
        public Nullable<int> int_extension { get; set; }
        public string str_contactname { get; set; }
        public string str_contactphone { get; set; }
        public string str_contactemail { get; set; }
        public Nullable<int> int_project { get; set; }
        public string str_no { get; set; }
        public string str_notes { get; set; }
        public string str_ocrdata { get; set; }
        /// <summary>
        /// Holds the contract file bytes, with the size and name beside them; a null array means no
        /// file is set on this object.
        /// </summary>
        public byte[] bin_contract { get; set; }
        public Nullable<int> int_filesize { get; set; }
        public string str_filename { get; set; }
        public string str_supplier_number { get; set; }
        public Nullable<int> int_email { get; set; }
        /// <summary>
        /// Here str_name is followed directly by int_salesman, whereas contract places str_metaxml
        /// between them.
        /// </summary>
        public string str_name { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public string str_comments { get; set; }
    }
}
