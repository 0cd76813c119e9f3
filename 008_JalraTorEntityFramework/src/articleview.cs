/*
 * Combines the article members, minus bin_image and str_image_contenttype, with extra members such
 * as articleorder_id, int_ordertype, time_out and the project fields, and ends with the two
 * voucher strings. Like the other view classes, it declares everything itself and inherits nothing
 * from article.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class articleview
    {
        /// <summary>
        /// Besides id, int_status is the only member typed as a plain int. Both read 0 on a new
        /// instance.
        /// </summary>
        public int id { get; set; }
        public string str_no { get; set; }
        public Nullable<int> int_no { get; set; }
        public Nullable<int> int_category { get; set; }
        public string str_name { get; set; }
        public string str_description { get; set; }
        public string str_comment { get; set; }
        public Nullable<int> int_unit { get; set; }
        public Nullable<decimal> dec_pricebuy { get; set; }
        public Nullable<decimal> dec_price { get; set; }
        public string str_badge { get; set; }
        public Nullable<int> int_producttype { get; set; }
        public string str_storageplace { get; set; }
        public string str_acquired { get; set; }
        public string str_acquirereference { get; set; }
        public Nullable<int> int_office { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public string str_deletereason { get; set; }
        public string str_serialno { get; set; }
        public Nullable<int> int_type { get; set; }
        public Nullable<int> int_flags { get; set; }
        public Nullable<decimal> dec_consumption { get; set; }
        public Nullable<decimal> dec_latitude { get; set; }
        public Nullable<decimal> dec_longitude { get; set; }
        public Nullable<System.DateTime> time_timestamp { get; set; }
        public Nullable<decimal> dec_heading { get; set; }
        public Nullable<decimal> dec_speed { get; set; }
        public Nullable<System.DateTime> time_received { get; set; }
        /// <summary>
        /// dec_accuracy is declared int? here as in article, so it holds only whole numbers or
        /// null.
        /// </summary>
        public Nullable<int> dec_accuracy { get; set; }
        public Nullable<int> int_stocklabel { get; set; }
        public Nullable<decimal> dec_temperature { get; set; }
        public Nullable<int> int_supplier { get; set; }
        public Nullable<int> articleorder_id { get; set; }
        public Nullable<int> int_ordertype { get; set; }
        /// <summary>
        /// time_out is a string, as in articleorder_line, so this type does not parse or check it
        /// as a date.
        /// </summary>
        public string time_out { get; set; }
        public string str_receiver { get; set; }
        public string str_workingsite { get; set; }
        public Nullable<int> int_project0 { get; set; }
        public Nullable<int> int_project1 { get; set; }
        public Nullable<int> int_project2 { get; set; }
        /// <summary>
        /// int_status is a plain int: it defaults to 0 and cannot store null, so a stored 0 cannot
        /// be told apart from an unset value within this instance.
        /// </summary>
        public int int_status { get; set; }
        public Nullable<int> int_workorder { get; set; }
        /// <summary>
        /// str_project is a single string kept alongside the three int_project columns, and nothing
        /// here fills it or checks it against them.
        /// </summary>
        public string str_project { get; set; }
        public string str_voucher_account { get; set; }
        public string str_voucher_counteraccount { get; set; }
    }
}
