/*
 * Stores one line of an edinote: article number, name, unit, quantity, buy price, discount, price
 * and invoice quantity, plus exclude, no-cost and summary flags.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class edinote_line
    {
        public int id { get; set; }
        /// <summary>
        /// Back link to the owning edinote's id; null leaves the line unattached.
        /// </summary>
        public Nullable<int> int_edinote { get; set; }
        public string str_article_no { get; set; }
        public string str_name { get; set; }
        /// <summary>
        /// Quantity and invoice quantity are separate fields, so they can hold different values.
        /// </summary>
        public Nullable<decimal> dec_quantity { get; set; }
        public Nullable<decimal> dec_pricebuy { get; set; }
        public string str_unit { get; set; }
        public Nullable<int> int_exclude { get; set; }
        public Nullable<int> int_nocost { get; set; }
        public Nullable<decimal> dec_discount { get; set; }
        public Nullable<int> int_summaryextra { get; set; }
        public Nullable<decimal> dec_price { get; set; }
        public Nullable<decimal> dec_invoicequantity { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
