/*
 * Entity class with most of workorder's columns under the same names and types. It adds columns
 * workorder lacks, such as the int_days_ counts, the year and year-month strings, time_invoiced,
 * time_lasttimereport and the _actual variants. It has no dec_temperature or time_status99. With
 * no Table attribute, its table name comes from Entity Framework convention unless it is
 * configured otherwise.
 */
namespace JalraTor.EntityFramework
{
    using System;
    using System.ComponentModel.DataAnnotations.Schema;

    public class workorderview
    {
        /// <summary>
        /// The only non-nullable property besides int_hassplitreference.
        /// </summary>
        public int id { get; set; }

        public int? int_project0 { get; set; }

        public int? int_project1 { get; set; }

        public int? int_project2 { get; set; }

        public int? int_company { get; set; }

        public int? int_custom4 { get; set; }

        public string str_workingsite { get; set; }

        public string str_comment { get; set; }

        public int? int_status { get; set; }

        public DateTime? time_start { get; set; }

        /// <summary>
        /// A string, as in workorder, while time_start is DateTime?.
        /// </summary>
        public string time_end { get; set; }

        public DateTime? time_created { get; set; }

        public DateTime? time_modified { get; set; }

        public string str_corporateno { get; set; }

        public string str_assigner { get; set; }

        public string str_invoicemarking { get; set; }

        public string str_invoice_name { get; set; }

        public string str_invoice_address1 { get; set; }

        public string str_invoice_address2 { get; set; }

        public string str_invoice_postcode { get; set; }

        public string str_invoice_city { get; set; }

        public string str_invoice_phone { get; set; }

        public string str_invoice_mobile { get; set; }

        public string str_invoice_fax { get; set; }

        public string str_invoice_email { get; set; }

        public string str_no { get; set; }

        public string str_description { get; set; }

        public int? int_custom3 { get; set; }

        public int? int_custom2 { get; set; }

        public string str_contactperson { get; set; }

        public string str_contactphone { get; set; }

        public int? int_debitmethod { get; set; }

        public int? int_price { get; set; }

        public int? int_subcontent { get; set; }

        public int? int_ordertype { get; set; }

        public int? int_office { get; set; }

        /// <summary>
        /// Id of Salesman (users)
        /// </summary>
        public int? int_salesman { get; set; }

        public string str_pricelist { get; set; }

        public string str_time { get; set; }

        public string str_buyername { get; set; }

        public string str_buyerphone { get; set; }

        public string str_city { get; set; }

        public string str_customtext2 { get; set; }

        public int? int_flags { get; set; }

        public string str_ordermarking { get; set; }

        public string str_customtext3 { get; set; }

        public int? int_preinvoice { get; set; }

        /// <summary>
        /// Placed here rather than near the end as in workorder. Columns match by name, so the
        /// order does not matter.
        /// </summary>
        public string str_project { get; set; }

        /// <summary>
        /// Held as a string, not as a DateTime.
        /// </summary>
        public string time_invoiced { get; set; }

        public int? int_manager { get; set; }

        public string str_contactemail { get; set; }

        public string str_buyeremail { get; set; }

        public decimal? dec_latitude { get; set; }

        public decimal? dec_longitude { get; set; }

        public DateTime? time_timestamp { get; set; }

        public decimal? dec_heading { get; set; }

        public decimal? dec_speed { get; set; }

        public DateTime? time_received { get; set; }

        /// <summary>
        /// int?, as in workorder.
        /// </summary>
        public int? dec_accuracy { get; set; }

        public int? int_custom1 { get; set; }

        public int? int_custom5 { get; set; }

        public string str_customtext1 { get; set; }

        public int? int_splitreference { get; set; }

        /// <summary>
        /// Year-month and year values held as strings; no code here builds them.
        /// </summary>
        public string time_yearmonth { get; set; }

        public string str_year { get; set; }

        public int? int_scheme_exists { get; set; }

        public string str_xmlcode { get; set; }

        public string str_corporateno_separate { get; set; }

        public string str_assigner_separate { get; set; }

        public string str_invoicemarking_separate { get; set; }

        public string str_invoice_name_separate { get; set; }

        public string str_invoice_address1_separate { get; set; }

        public string str_invoice_address2_separate { get; set; }

        public string str_invoice_postcode_separate { get; set; }

        public string str_invoice_city_separate { get; set; }

        public string str_invoice_phone_separate { get; set; }

        public string str_invoice_mobile_separate { get; set; }

        public string str_invoice_fax_separate { get; set; }

        public string str_invoice_email_separate { get; set; }

        public string str_no_separate { get; set; }

        public string str_pricelist_separate { get; set; }

        public string str_buyername_separate { get; set; }

        public string str_buyerphone_separate { get; set; }

        public string str_buyeremail_separate { get; set; }

        /// <summary>
        /// A nullable DateTime with no counterpart in workorder.
        /// </summary>
        public DateTime? time_lasttimereport { get; set; }

        public DateTime? time_status0 { get; set; }

        public DateTime? time_status1 { get; set; }

        public DateTime? time_status2 { get; set; }

        public DateTime? time_status3 { get; set; }

        public DateTime? time_status4 { get; set; }

        public DateTime? time_status5 { get; set; }

        public DateTime? time_status6 { get; set; }

        public string str_external_reference { get; set; }

        public int? int_custom6 { get; set; }

        public int? int_custom7 { get; set; }

        public int? int_custom8 { get; set; }

        public int? int_custom9 { get; set; }

        public string str_customtext4 { get; set; }

        public string str_customtext5 { get; set; }

        public string str_customtext6 { get; set; }

        public string str_customtext7 { get; set; }

        public string str_customtext8 { get; set; }

        public string str_customtext9 { get; set; }

        /// <summary>
        /// The _actual properties sit beside base columns of the same name; this class does not
        /// relate their values.
        /// </summary>
        public string str_assigner_actual { get; set; }

        /// <summary>
        /// Five nullable day counts. Their names are kept as they stand, and no code here computes
        /// them.
        /// </summary>
        public int? int_days_nyinkommen_pagaende { get; set; }

        public int? int_days_nyinkommen_avslutad { get; set; }

        public int? int_days_avslutad_fakturerad { get; set; }

        public int? int_days_nyinkommen_fakturerad { get; set; }

        public int? int_days_lasttimereport_fakturerad { get; set; }

        /// <summary>
        /// Strings held beside the DateTime? time_created; nothing here derives one from the other.
        /// </summary>
        public string time_created_yearmonth { get; set; }

        public string time_created_year { get; set; }

        public DateTime? time_first_scheme { get; set; }

        /// <summary>
        /// A string beside the DateTime? time_first_scheme above.
        /// </summary>
        public string time_first_scheme_date { get; set; }

        public string str_external_system { get; set; }

        public string str_buyername_actual { get; set; }

        public string str_buyerphone_actual { get; set; }

        /// <summary>
        /// A plain int, not nullable. A null in this column makes Entity Framework fail when
        /// loading the row, and an unset value reads as 0.
        /// </summary>
        public int int_hassplitreference { get; set; }
    }
}
