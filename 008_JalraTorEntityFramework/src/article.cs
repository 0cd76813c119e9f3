/*
 * Wide record of fields: codes, texts, prices as decimal, further decimal values, timestamps and
 * an image blob, all as public auto-properties. Only id is non-nullable, so every other member
 * starts null.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class article
    {
        public int id { get; set; }
        public string str_no { get; set; }
        public Nullable<int> int_no { get; set; }
        public Nullable<int> int_category { get; set; }
        public string str_name { get; set; }
        public string str_description { get; set; }
        public string str_comment { get; set; }
        public Nullable<int> int_unit { get; set; }
        /// <summary>
        /// Prices use decimal?, so values are exact base-10 and can be null, which is different
        /// from 0. Reading .Value on a null one throws InvalidOperationException.
        /// </summary>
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
        /// dec_accuracy is typed int?, unlike the decimal? members around it, so it holds only
        /// whole numbers or null.
        /// </summary>
        public Nullable<int> dec_accuracy { get; set; }
        public Nullable<int> int_stocklabel { get; set; }
        public Nullable<decimal> dec_temperature { get; set; }
        public Nullable<int> int_supplier { get; set; }
        /// <summary>
        /// bin_image is a byte array, and the auto-property stores the reference it is given, so
        /// later changes to that array show through this member. str_image_contenttype is a
        /// separate string that nothing here ties to the bytes.
        /// </summary>
        public byte[] bin_image { get; set; }
        public string str_image_contenttype { get; set; }
        public string str_voucher_account { get; set; }
        public string str_voucher_counteraccount { get; set; }
    }
}
