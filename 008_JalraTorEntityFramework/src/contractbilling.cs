/*
 * Describes one recurring billing line for a work order. It holds the article and name, supplier,
 * contract start and end, monthly fee and cost, invoice interval and offset, and the date invoiced
 * until. It also holds quantity, unit, discount and flag fields, with no arithmetic of its own.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class contractbilling
    {
        public int id { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public string str_article_no { get; set; }
        public string str_name { get; set; }
        public Nullable<int> int_supplier { get; set; }
        public string time_contract_start { get; set; }
        public string time_contract_end { get; set; }
        /// <summary>
        /// Money and quantity fields use decimal, which keeps base-10 amounts such as 0.1 exact.
        /// They are nullable, so a missing fee is null rather than 0.
        /// </summary>
        public Nullable<decimal> dec_monthly_fee { get; set; }
        public Nullable<decimal> dec_monthly_cost { get; set; }
        public Nullable<int> int_invoice_interval_months { get; set; }
        public string time_invoiced_until { get; set; }
        public Nullable<int> int_invoice_offset { get; set; }
        public Nullable<int> int_contract_months { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_unit { get; set; }
        public string str_unit { get; set; }
        public Nullable<decimal> dec_quantity { get; set; }
        public Nullable<int> int_flags { get; set; }
        public string str_quantity_url { get; set; }
        public Nullable<int> int_inactive { get; set; }
        public Nullable<decimal> dec_discount { get; set; }
        public Nullable<int> int_splitpermonth { get; set; }
        public string str_quantity_url2 { get; set; }
        public string str_quantity_url3 { get; set; }
    }
}
