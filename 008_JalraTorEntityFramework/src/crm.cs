/*
 * Holds one customer record: corporate number, assigner, full invoice address and contact data,
 * comment, status and deletion flags, a company link and timestamps. Nine nullable integer slots
 * and nine text custom slots let each record carry extra values. The salesman and category lists
 * are kept as strings beside them. The partial class holds only settable properties.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class crm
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
        public string str_comment { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        /// <summary>
        /// int_custom1 sits here, apart from int_custom2 to int_custom9 further down. All nine are
        /// nullable, so an unused slot reads as null.
        /// </summary>
        public Nullable<int> int_custom1 { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_no { get; set; }
        public string str_web { get; set; }
        public string str_email { get; set; }
        public string str_importantnotes { get; set; }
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
        /// <summary>
        /// These lists are plain strings; this class neither parses them nor keeps them in step
        /// with any separate link records.
        /// </summary>
        public string str_salesmanlist { get; set; }
        public string str_categorylist { get; set; }
        public string str_invoiceinfo { get; set; }
        /// <summary>
        /// Nullable layout choice; null means none was set on this record.
        /// </summary>
        public Nullable<int> int_preinvoicelayout { get; set; }
    }
}
