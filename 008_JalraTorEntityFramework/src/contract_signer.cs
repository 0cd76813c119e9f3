/*
 * Records one signer of a contract: name, customer, city and email, nullable sent and signed
 * timestamps, the ip and hash strings, and link and type codes.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class contract_signer
    {
        public int id { get; set; }
        public Nullable<int> int_contract { get; set; }
        public string str_name { get; set; }
        public string str_customer { get; set; }
        public string str_city { get; set; }
        public string str_email { get; set; }
        public Nullable<System.DateTime> time_sent { get; set; }
        /// <summary>
        /// Stays null until a signing time is set; the class itself has no code that fills it in.
        /// </summary>
        public Nullable<System.DateTime> time_signed { get; set; }
        public string str_ip { get; set; }
        public string str_hash { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<int> int_signer { get; set; }
        public Nullable<int> int_signtype { get; set; }
        public Nullable<int> int_filemanager { get; set; }
    }
}
