/*
 * Repeats every member of articleorder_line and adds day counts, sums and consumption values. It
 * declares them itself instead of inheriting, so a change to articleorder_line does not appear
 * here.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class articleorder_lineview
    {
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
        /// int_workingdays and int_holidays are strings despite the int_ prefix. Numeric use needs
        /// parsing, and int.Parse throws on text that is not a number.
        /// </summary>
        public string int_workingdays { get; set; }
        public string int_holidays { get; set; }
        /// <summary>
        /// dec_consumption is a non-nullable decimal, so it defaults to 0 and cannot hold null,
        /// unlike the decimal? fields above it.
        /// </summary>
        public decimal dec_consumption { get; set; }
        public Nullable<int> int_days { get; set; }
        /// <summary>
        /// The int_sum members are decimal?, so they can carry fractional values such as 2.5, while
        /// int_days stays an int?.
        /// </summary>
        public Nullable<decimal> int_sumdays { get; set; }
        public Nullable<decimal> int_sumworkingdays { get; set; }
        public Nullable<decimal> int_sumholidays { get; set; }
        public Nullable<decimal> int_sumchargeabledays { get; set; }
        /// <summary>
        /// dec_sumconsumption is double?, a binary floating-point type. C# has no implicit
        /// conversion between double and decimal, so combining it with the decimal members needs an
        /// explicit cast.
        /// </summary>
        public Nullable<double> dec_sumconsumption { get; set; }
    }
}
