/*
 * Repeats every edinote property under the same names and adds int_rows. int_status differs: here
 * it is a plain int, so a null status from edinote cannot be copied in directly, and an unset
 * value reads as 0.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class edinoteview
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_suppliername { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public string str_reference { get; set; }
        public string str_ordermarking { get; set; }
        public string str_ordernumber { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_preinvoice { get; set; }
        public int int_status { get; set; }
        public Nullable<int> int_supplier { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<int> int_project0 { get; set; }
        public Nullable<int> int_project1 { get; set; }
        public Nullable<int> int_project2 { get; set; }
        public string str_project { get; set; }
        /// <summary>
        /// Nullable, so null means no row count was set on this object.
        /// </summary>
        public Nullable<int> int_rows { get; set; }
    }
}
