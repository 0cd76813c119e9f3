/*
 * Holds one certificate record with holder and issuer names stored as their own strings next to
 * the nullable int int_issuer. This class does not keep those name copies in step with anything.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class certificate
    {
        public int id { get; set; }
        public string str_firstname { get; set; }
        public string str_lastname { get; set; }
        public string str_company { get; set; }
        public string str_corporateno { get; set; }
        public Nullable<int> int_issuer { get; set; }
        public string str_issuer_firstname { get; set; }
        public string str_issuer_lastname { get; set; }
        public string str_issuer_company { get; set; }
        /// <summary>
        /// time_issued is a DateTime? separate from time_created, and either can be null
        /// independently.
        /// </summary>
        public Nullable<System.DateTime> time_issued { get; set; }
        public string str_comment { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
