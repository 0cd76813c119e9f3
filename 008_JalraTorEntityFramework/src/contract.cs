/*
 * Holds one contract record as settable properties: header and body text, mail subject and body,
 * status and type codes, start and end dates, contact details, and the stored file with its size
 * and name. It also carries links such as company, project and salesman. No logic lives here, and
 * the partial declaration lets other code add members.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class contract
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_header { get; set; }
        public string str_text { get; set; }
        public string str_customer { get; set; }
        public string str_mailsubject { get; set; }
        public string str_mailbody { get; set; }
        public Nullable<int> int_status { get; set; }
        /// <summary>
        /// Date fields here are strings, so nothing in this class checks their format or that start
        /// comes before end.
        /// </summary>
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
        /// Raw file bytes. int_filesize is a separate nullable field, and this class does not tie
        /// it to the array length.
        /// </summary>
        public byte[] bin_contract { get; set; }
        public Nullable<int> int_filesize { get; set; }
        public string str_filename { get; set; }
        public string str_supplier_number { get; set; }
        public Nullable<int> int_email { get; set; }
        public string str_name { get; set; }
        public string str_metaxml { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public string str_comments { get; set; }
    }
}
