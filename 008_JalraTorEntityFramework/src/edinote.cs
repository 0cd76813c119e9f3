/*
 * Holds one supplier note header: supplier name and link, date, reference, order marking and
 * number, and status. It also links to a work order, a pre-invoice and three project slots, plus a
 * project string. The note's lines sit in edinote_line objects, which point back through
 * int_edinote.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class edinote
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_suppliername { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public string str_reference { get; set; }
        public string str_ordermarking { get; set; }
        public string str_ordernumber { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_supplier { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<int> int_project0 { get; set; }
        public Nullable<int> int_project1 { get; set; }
        public Nullable<int> int_project2 { get; set; }
        public Nullable<int> int_preinvoice { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_project { get; set; }
    }
}
