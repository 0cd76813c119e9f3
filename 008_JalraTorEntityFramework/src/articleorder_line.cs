/*
 * Holds one line as public auto-properties. int_articleorder and int_line_no are plain nullable
 * ints, with no link or numbering logic in this class.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class articleorder_line
    {
        public int id { get; set; }
        public Nullable<int> int_articleorder { get; set; }
        public Nullable<int> int_line_no { get; set; }
        public string str_article_no { get; set; }
        public string str_name { get; set; }
        /// <summary>
        /// dec_quantity, dec_pricebuy, dec_price and dec_discount are decimal?, so null is distinct
        /// from 0. Arithmetic on them needs a null check or GetValueOrDefault().
        /// </summary>
        public Nullable<decimal> dec_quantity { get; set; }
        public Nullable<int> int_unit { get; set; }
        public string str_unit { get; set; }
        public Nullable<decimal> dec_pricebuy { get; set; }
        public Nullable<decimal> dec_price { get; set; }
        public Nullable<int> int_returnedto { get; set; }
        public Nullable<int> int_producttype { get; set; }
        public Nullable<int> int_exclude { get; set; }
        /// <summary>
        /// time_out and time_in are strings, while time_created and time_modified are DateTime?.
        /// These two therefore carry no type-checked date and compare as text.
        /// </summary>
        public string time_out { get; set; }
        public string time_in { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_imported_articleno { get; set; }
        public string str_imported_name { get; set; }
        public Nullable<int> int_salesman_out { get; set; }
        public Nullable<int> int_salesman_in { get; set; }
        public Nullable<int> int_nocost { get; set; }
        public Nullable<decimal> dec_discount { get; set; }
        public Nullable<int> int_preinvoiceseparate { get; set; }
        public Nullable<int> int_holidaydebit { get; set; }
        public Nullable<int> int_salesman_line { get; set; }
        public Nullable<int> int_supplier { get; set; }
        public Nullable<int> int_flags { get; set; }
    }
}
