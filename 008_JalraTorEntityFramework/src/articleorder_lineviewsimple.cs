/*
 * Has the same members as articleorder_lineview up to dec_consumption, without the int_days and
 * sum fields that follow it there. Each class declares its own copy, so they must be edited
 * separately to stay aligned.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class articleorder_lineviewsimple
    {
        /// <summary>
        /// id is the only non-nullable int, so every other numeric column accepts null.
        /// </summary>
        public int id { get; set; }
        public Nullable<int> int_articleorder { get; set; }
        public Nullable<int> int_line_no { get; set; }
        public string str_article_no { get; set; }
        public string str_name { get; set; }
        public Nullable<decimal> dec_quantity { get; set; }
        public Nullable<int> int_unit { get; set; }
        public string str_unit { get; set; }
        public Nullable<decimal> dec_pricebuy { get; set; }
        public Nullable<decimal> dec_price { get; set; }
        public Nullable<int> int_returnedto { get; set; }
        public Nullable<int> int_producttype { get; set; }
        public Nullable<int> int_exclude { get; set; }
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
        /// <summary>
        /// int_workingdays and int_holidays hold strings here as well, so turning them into numbers
        /// is left to the caller.
        /// </summary>
        public string int_workingdays { get; set; }
        public string int_holidays { get; set; }
        /// <summary>
        /// Non-nullable decimal: a new instance has 0, and a null value has no representation in
        /// this member.
        /// </summary>
        public decimal dec_consumption { get; set; }
    }
}
