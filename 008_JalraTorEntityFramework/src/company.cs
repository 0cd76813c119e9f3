/*
 * Stores one company's settings as plain settable properties: contact and registration text, giro
 * and VAT strings, several export article-number strings, login-block and work-order footer text,
 * and accrual settings. The class has no methods, and because it is partial, other declarations
 * may extend it.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class company
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public string str_trashcustomerno { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_companyname { get; set; }
        public string str_address1 { get; set; }
        public string str_address2 { get; set; }
        public string str_phone { get; set; }
        public string str_fax { get; set; }
        public string str_web { get; set; }
        public string str_email { get; set; }
        public string str_plusgiro { get; set; }
        public string str_bankgiro { get; set; }
        public string str_corporateidno { get; set; }
        public string str_vatno { get; set; }
        public string str_logo { get; set; }
        public string str_export_articleno_aconto { get; set; }
        public string str_export_articleno_fastpris { get; set; }
        public string str_export_articleno_contractor { get; set; }
        public string str_export_articleno_supplierinvoice { get; set; }
        /// <summary>
        /// Nullable, so a company with no parent link holds null here rather than 0.
        /// </summary>
        public Nullable<int> int_parent { get; set; }
        public string str_export_articleno_consumption { get; set; }
        public string str_block_login_message { get; set; }
        public string str_export_articleno_withoutarticleno { get; set; }
        public string str_workorder_footer { get; set; }
        public string str_export_articleno_servicecar { get; set; }
        public string str_accrualaccounts { get; set; }
        public string str_accrual_verification_series { get; set; }
        /// <summary>
        /// Kept as a string, unlike the DateTime created and modified stamps, so this class neither
        /// parses nor checks its format.
        /// </summary>
        public string time_terminationdate { get; set; }
    }
}
