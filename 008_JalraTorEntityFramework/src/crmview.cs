/*
 * Widens the crm record by carrying every crm property under the same name and type. It adds
 * str_imported_ copies of the corporate number, assigner and invoice fields, plus a price list
 * number and name, a discount agreement string and a nullable imported customer link. Keeping both
 * sets side by side lets code compare each stored value with its imported one. It is a partial
 * class of settable properties with no logic.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class crmview
    {
        public int id { get; set; }
        public string str_corporateno { get; set; }
        public string str_assigner { get; set; }
        public string str_invoice_name { get; set; }
        public string str_invoice_address1 { get; set; }
        public string str_invoice_address2 { get; set; }
        public string str_invoice_postcode { get; set; }
        public string str_invoice_city { get; set; }
        public string str_invoice_phone { get; set; }
        public string str_invoice_mobile { get; set; }
        public string str_invoice_fax { get; set; }
        public string str_invoice_email { get; set; }
        /// <summary>
        /// Each str_imported_ field pairs with the field of the same suffix above, for example
        /// str_imported_invoice_city with str_invoice_city; nothing here copies one into the other.
        /// </summary>
        public string str_imported_corporateno { get; set; }
        public string str_imported_assigner { get; set; }
        public string str_imported_invoice_name { get; set; }
        public string str_imported_invoice_address1 { get; set; }
        public string str_imported_invoice_address2 { get; set; }
        public string str_imported_invoice_postcode { get; set; }
        public string str_imported_invoice_city { get; set; }
        public string str_imported_invoice_phone { get; set; }
        public string str_imported_invoice_mobile { get; set; }
        public string str_imported_invoice_fax { get; set; }
        public string str_imported_invoice_email { get; set; }
        /// <summary>
        /// The price list and discount fields exist only in this class, not in crm, so a crm object
        /// has nowhere to receive them.
        /// </summary>
        public string str_pricelist { get; set; }
        public string str_pricelist_name { get; set; }
        public string str_discount_agreement { get; set; }
        public string str_comment { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_no { get; set; }
        /// <summary>
        /// Nullable, so a record with no imported customer holds null.
        /// </summary>
        public Nullable<int> int_imported_customer { get; set; }
        public string str_web { get; set; }
        public string str_email { get; set; }
        public string str_importantnotes { get; set; }
        /// <summary>
        /// Property order differs from crm, which places int_custom1 earlier, but names and types
        /// still match.
        /// </summary>
        public Nullable<int> int_custom1 { get; set; }
        public Nullable<int> int_custom2 { get; set; }
        public Nullable<int> int_custom3 { get; set; }
        public Nullable<int> int_custom4 { get; set; }
        public Nullable<int> int_custom5 { get; set; }
        public Nullable<int> int_custom6 { get; set; }
        public Nullable<int> int_custom7 { get; set; }
        public Nullable<int> int_custom8 { get; set; }
        public Nullable<int> int_custom9 { get; set; }
        public string str_customtext1 { get; set; }
        public string str_customtext2 { get; set; }
        public string str_customtext3 { get; set; }
        public string str_customtext4 { get; set; }
        public string str_customtext5 { get; set; }
        public string str_customtext6 { get; set; }
        public string str_customtext7 { get; set; }
        public string str_customtext8 { get; set; }
        public string str_customtext9 { get; set; }
        public string str_salesmanlist { get; set; }
        public string str_categorylist { get; set; }
        public string str_invoiceinfo { get; set; }
        public Nullable<int> int_preinvoicelayout { get; set; }
    }
}
