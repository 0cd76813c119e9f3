/*
 * Declares plain data classes for supplier invoices and their lines, settings, parameters,
 * templates, n-grams and models, a fraud list, tabs, time reports and their lines and batches,
 * update history and vehicles. Each class holds only auto-implemented properties, with no methods,
 * no shared state and no required call order. The only links between classes are integer fields
 * named after another class, such as int_supplierinvoice or int_timereport, and nothing here
 * checks them. Nullable<T> properties can be null as well as any T, while the few plain int
 * properties start at 0 on a new instance.
 */
using System;
using System.Data.Entity;
using System.Data.Entity.Infrastructure;

namespace JalraTor.EntityFramework
{
    /// <summary>
    /// One supplier invoice row. Entered values sit beside values prefixed auto_, and string date
    /// and year fields sit beside DateTime timestamps, so one fact can appear in several properties
    /// that nothing here keeps in step.
    /// </summary>
    public class supplierinvoiceview
    {
        /// <summary>
        /// A plain int, so a new instance reads 0 until the property is set; it can never be null.
        /// </summary>
        public int id { get; set; }
        public Nullable<int> int_filesize { get; set; }
        public string str_filename { get; set; }
        public string str_ocrdata { get; set; }
        /// <summary>
        /// Nullable, so null and 0 are distinct states, and a filter such as int_company == 5 skips
        /// rows where it is null.
        /// </summary>
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_documentno { get; set; }
        public string str_type_of_invoice { get; set; }
        public string str_supplier_number { get; set; }
        public string str_supplier_name { get; set; }
        public string str_customer_number { get; set; }
        public string str_invoice_number { get; set; }
        public string str_organisation_number { get; set; }
        public string str_profit_centre { get; set; }
        public Nullable<int> int_constructionvat { get; set; }
        /// <summary>
        /// Arithmetic on decimal? is lifted: dec_total + dec_cargo_fee gives null if either operand
        /// is null, so 100m plus a null fee yields null rather than 100m.
        /// </summary>
        public Nullable<decimal> dec_total { get; set; }
        public Nullable<decimal> dec_cargo_fee { get; set; }
        public Nullable<decimal> dec_vat_amount { get; set; }
        public string str_currency_code { get; set; }
        public Nullable<decimal> dec_currency_rate { get; set; }
        public string str_notes { get; set; }
        public string str_credit_number { get; set; }
        public Nullable<int> int_ignore_check_invnr { get; set; }
        /// <summary>
        /// The lock time, int_lock_salesman and int_lock_sessionid are separate nullable fields,
        /// and nothing in the class requires them to be set or cleared together.
        /// </summary>
        public Nullable<System.DateTime> time_lock { get; set; }
        /// <summary>
        /// These are int? here but long? on supplierinvoiceviewall and supplierinvoice_line.
        /// Copying from those needs an explicit cast such as (int?)line.int_project0, and a value
        /// above 2147483647 wraps in an unchecked context or throws in a checked one.
        /// </summary>
        public Nullable<int> int_project0 { get; set; }
        public Nullable<int> int_project1 { get; set; }
        public Nullable<int> int_project2 { get; set; }
        /// <summary>
        /// Dates here are strings, so comparisons are textual and run character by character. "10"
        /// sorts before "9", so only fixed-width formats order as their values would.
        /// </summary>
        public string str_invoice_date { get; set; }
        public string str_due_date { get; set; }
        public string str_project { get; set; }
        /// <summary>
        /// Despite the time_ prefix this is a string, unlike time_created and time_modified, which
        /// are DateTime?. Code moving values between them must parse or format.
        /// </summary>
        public string time_invoiced { get; set; }
        public Nullable<int> int_exported { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_lock_salesman { get; set; }
        public Nullable<int> int_lock_sessionid { get; set; }
        public string str_exporterror { get; set; }
        /// <summary>
        /// Non-nullable, unlike int_exported above it, so an export status is always present and
        /// defaults to 0.
        /// </summary>
        public int int_exportstatus { get; set; }
        public Nullable<decimal> dec_sum { get; set; }
        public string str_proposed_attesters { get; set; }
        public string str_proposed_accounts { get; set; }
        public Nullable<int> int_linetemplate { get; set; }
        public string str_tokens { get; set; }
        public Nullable<int> int_processed_for_training { get; set; }
        public string str_tagged_ocrdata { get; set; }
        /// <summary>
        /// Each auto_ value has the same type as its entered counterpart, for example
        /// dec_auto_total and dec_total are both decimal?, so the two can be compared or copied
        /// without conversion.
        /// </summary>
        public string str_auto_invoice_number { get; set; }
        public Nullable<decimal> dec_auto_total { get; set; }
        public Nullable<decimal> dec_auto_vat_amount { get; set; }
        public string str_auto_invoice_date { get; set; }
        public string str_auto_due_date { get; set; }
        public string str_auto_organisation_number { get; set; }
        /// <summary>
        /// The six _old fields match the six auto_ fields above one for one in name and type, so
        /// each current auto value can be assigned straight to its _old partner.
        /// </summary>
        public string str_auto_invoice_number_old { get; set; }
        public Nullable<decimal> dec_auto_total_old { get; set; }
        public Nullable<decimal> dec_auto_vat_amount_old { get; set; }
        public string str_auto_invoice_date_old { get; set; }
        public string str_auto_due_date_old { get; set; }
        public string str_auto_organisation_number_old { get; set; }
        public Nullable<int> int_exclude_for_training { get; set; }
        public string str_debug_data { get; set; }
        public string str_devoitdata { get; set; }
        public string str_hash { get; set; }
        public Nullable<int> int_automatic_suggestions { get; set; }
        public Nullable<int> int_email { get; set; }
        /// <summary>
        /// Nullable int, so a missing score (null) differs from a score of 0.
        /// </summary>
        public Nullable<int> int_fraud_score { get; set; }
        public string str_auto_bgiro { get; set; }
        public string str_auto_pgiro { get; set; }
        public string str_auto_orgnr { get; set; }
        public string str_auto_project { get; set; }
        public string str_notokens { get; set; }
        public string str_nodebugdata { get; set; }
        public string str_qrdata { get; set; }
        public string str_qrfields { get; set; }
        public Nullable<int> int_nextattester { get; set; }
        public string str_comments { get; set; }
        /// <summary>
        /// These year and date strings are separate from time_created. Setting time_created does
        /// not change them, and nothing in this class derives one from the other.
        /// </summary>
        public string time_created_yearmonth { get; set; }
        public string time_created_year { get; set; }
        public string time_created_date { get; set; }
        public string time_paid { get; set; }
        public Nullable<decimal> dec_debt { get; set; }
        public Nullable<int> int_verifystatus { get; set; }
        /// <summary>
        /// Null, 0 and any other value are three distinct states, so a test for int_deleted != 1
        /// also accepts null rows.
        /// </summary>
        public Nullable<int> int_deleted { get; set; }
        public string str_delivery_date { get; set; }
        public Nullable<int> int_workorder { get; set; }
    }

    /// <summary>
    /// A flattened row that combines invoice-level fields with line-level ones such as
    /// int_supplierinvoice_line, account and sum. It has no id property, so the invoice and line
    /// numbers are the only identifiers it carries.
    /// </summary>
    public class supplierinvoiceviewall
    {
        /// <summary>
        /// Nullable, unlike supplierinvoiceview.id, so a row can carry no invoice number at all.
        /// </summary>
        public Nullable<int> int_supplierinvoice { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_documentno { get; set; }
        public string str_suppliername { get; set; }
        public string str_supplier_number { get; set; }
        public string str_invoice_number { get; set; }
        public string str_supplierinvoiceno { get; set; }
        public string time_supplierinvoicedate { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public string time_created_yearmonth { get; set; }
        public string time_created_year { get; set; }
        public string str_type_of_invoice { get; set; }
        public string str_supplierinvoicetype { get; set; }
        public Nullable<decimal> dec_total { get; set; }
        public Nullable<int> int_nextattester { get; set; }
        public Nullable<int> int_supplierinvoice_line { get; set; }
        public string str_account_number { get; set; }
        public string str_account_text { get; set; }
        public string str_profit_centre { get; set; }
        /// <summary>
        /// long? here, matching supplierinvoice_line but wider than the int? on supplierinvoiceview
        /// and supplierinvoice_parameter.
        /// </summary>
        public Nullable<long> int_project0 { get; set; }
        public Nullable<long> int_project1 { get; set; }
        public Nullable<long> int_project2 { get; set; }
        public string str_project { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<decimal> dec_sum { get; set; }
        public Nullable<int> int_category { get; set; }
        public string str_invoicetext { get; set; }
        public Nullable<decimal> dec_invoicesum { get; set; }
        /// <summary>
        /// Both dec_chargepercent and int_chargepercent are decimal?, so either one keeps fractions
        /// such as 12.5 whatever its prefix.
        /// </summary>
        public Nullable<decimal> dec_chargepercent { get; set; }
        public Nullable<decimal> int_chargepercent { get; set; }
        public Nullable<int> int_exclude { get; set; }
        public Nullable<decimal> dec_maxcharge { get; set; }
        public Nullable<decimal> dec_overheadpercent { get; set; }
        public string str_article_no { get; set; }
        public Nullable<int> int_preinvoice { get; set; }
        public Nullable<int> int_bookkeepingstatus { get; set; }
        public string str_bookkeepingstatus { get; set; }
        /// <summary>
        /// time_paid and time_invoiced are strings here, as on supplierinvoiceview, while
        /// time_accrual_start_date below is DateTime?.
        /// </summary>
        public string time_paid { get; set; }
        public Nullable<decimal> dec_debt { get; set; }
        /// <summary>
        /// Non-nullable, so rows always carry a pre-invoice status, defaulting to 0 on a new
        /// instance.
        /// </summary>
        public int int_preinvoicestatus { get; set; }
        public string time_invoiced { get; set; }
        public string str_delivery_date { get; set; }
        public Nullable<System.DateTime> time_accrual_start_date { get; set; }
        /// <summary>
        /// The accrual start and month count are independent nullables, so either can be set
        /// without the other.
        /// </summary>
        public Nullable<int> int_accrual_months { get; set; }
        public string str_credit_number { get; set; }
        public string str_due_date { get; set; }
        public string str_organisation_number { get; set; }
    }

    /// <summary>
    /// Per-company settings keyed by str_no. The charge, overhead, article and exclude fields use
    /// the same names and types as on supplierinvoice_line, so values copy across without
    /// conversion.
    /// </summary>
    public class supplierinvoice_config
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_no { get; set; }
        public Nullable<int> int_project { get; set; }
        public string str_account_number { get; set; }
        public Nullable<decimal> dec_chargepercent { get; set; }
        /// <summary>
        /// dec_maxcharge and dec_overheadpercent are decimal? like dec_chargepercent, so any of
        /// them can be absent independently.
        /// </summary>
        public Nullable<decimal> dec_maxcharge { get; set; }
        public Nullable<decimal> dec_overheadpercent { get; set; }
        public string str_article_no { get; set; }
        public Nullable<int> int_exclude { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }

    /// <summary>
    /// One n-gram string tied to an invoice, supplier number and field. int_n and int_step share
    /// their names and int? type with supplierinvoice_model.
    /// </summary>
    public class supplierinvoice_gram
    {
        public int id { get; set; }
        public Nullable<int> int_supplierinvoice { get; set; }
        public string str_supplier_number { get; set; }
        public string str_field { get; set; }
        public string str_ngram { get; set; }
        /// <summary>
        /// Nullable, so an unprocessed flag can be null as well as 0.
        /// </summary>
        public Nullable<int> int_processed { get; set; }
        public Nullable<int> int_n { get; set; }
        public Nullable<int> int_step { get; set; }
    }

    /// <summary>
    /// One posting line of a supplier invoice, linked by int_supplierinvoice and ordered by the
    /// nullable int_lineno.
    /// </summary>
    public class supplierinvoice_line
    {
        public int id { get; set; }
        public Nullable<int> int_supplierinvoice { get; set; }
        public string str_account_number { get; set; }
        public string str_profit_centre { get; set; }
        public string str_project { get; set; }
        public Nullable<decimal> dec_amount { get; set; }
        /// <summary>
        /// Nullable, so sorting lines by it in LINQ to Objects puts null line numbers before 1,
        /// because the default comparer treats null as smallest.
        /// </summary>
        public Nullable<int> int_lineno { get; set; }
        public string str_auto { get; set; }
        public Nullable<int> int_insertspcs { get; set; }
        public Nullable<int> int_locked { get; set; }
        public string str_account_text { get; set; }
        /// <summary>
        /// long? here, so assigning to supplierinvoiceview.int_project0 needs a narrowing cast.
        /// </summary>
        public Nullable<long> int_project0 { get; set; }
        public Nullable<long> int_project1 { get; set; }
        public Nullable<long> int_project2 { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<decimal> dec_quantity { get; set; }
        /// <summary>
        /// The accrual start, month count and three counter strings are separate fields. Any
        /// combination can be filled, and nothing here enforces that they travel together.
        /// </summary>
        public Nullable<System.DateTime> time_accrual_start_date { get; set; }
        public Nullable<int> int_accrual_months { get; set; }
        public Nullable<int> int_preinvoice { get; set; }
        public string str_accrual_counter_account { get; set; }
        public string str_accrual_counter_project { get; set; }
        public string str_accrual_counter_profitcentre_code { get; set; }
        public Nullable<int> int_exclude { get; set; }
        /// <summary>
        /// The charge, category, invoice sum, text, max charge, overhead and article fields repeat
        /// names used on supplierinvoiceviewall and supplierinvoice_config, with matching types.
        /// </summary>
        public Nullable<decimal> dec_chargepercent { get; set; }
        public Nullable<int> int_category { get; set; }
        public Nullable<decimal> dec_invoicesum { get; set; }
        public string str_invoicetext { get; set; }
        public Nullable<decimal> dec_maxcharge { get; set; }
        public Nullable<decimal> dec_overheadpercent { get; set; }
        public string str_article_no { get; set; }
    }

    /// <summary>
    /// A template line with a nullable sort index, an account, a source field name, and a
    /// multiplier and addend held as decimal?.
    /// </summary>
    public class supplierinvoice_linetemplate
    {
        public int id { get; set; }
        public Nullable<int> int_parameters { get; set; }
        public string str_account_number { get; set; }
        public string str_field { get; set; }
        /// <summary>
        /// dec_multiplier and dec_add are both nullable, and lifted decimal arithmetic on a null
        /// operand gives null, so x * dec_multiplier + dec_add is null if either is unset.
        /// </summary>
        public Nullable<decimal> dec_multiplier { get; set; }
        public Nullable<int> int_sortindex { get; set; }
        public Nullable<int> int_insertspcs { get; set; }
        public Nullable<int> int_locked { get; set; }
        public Nullable<int> int_copyproject { get; set; }
        public string str_project { get; set; }
        public string str_profit_centre { get; set; }
        public Nullable<decimal> dec_add { get; set; }
    }

    /// <summary>
    /// Pairs a supplier id string with an index string and the same int_n and int_step fields as
    /// supplierinvoice_gram.
    /// </summary>
    public class supplierinvoice_model
    {
        public int id { get; set; }
        public string str_supplier_id { get; set; }
        public string str_index { get; set; }
        public Nullable<int> int_n { get; set; }
        public Nullable<int> int_step { get; set; }
    }

    /// <summary>
    /// Parameters keyed by company and document number.
    /// </summary>
    public class supplierinvoice_parameter
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_exclude { get; set; }
        public Nullable<int> int_documentno { get; set; }
        /// <summary>
        /// Declared decimal? despite the int_ prefix, so reading it into an int needs an explicit
        /// cast that drops any fraction: 12.9 becomes 12.
        /// </summary>
        public Nullable<decimal> int_chargepercent { get; set; }
        public Nullable<int> int_invoiced { get; set; }
        public Nullable<int> int_preinvoice { get; set; }
        public Nullable<int> int_category { get; set; }
        /// <summary>
        /// int? here, unlike the long? project fields on supplierinvoice_line.
        /// </summary>
        public Nullable<int> int_project0 { get; set; }
        public Nullable<int> int_project1 { get; set; }
        public Nullable<int> int_project2 { get; set; }
        public Nullable<decimal> dec_invoicesum { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public string str_invoicetext { get; set; }
        public string str_account_number { get; set; }
    }

    /// <summary>
    /// A named template owned by a nullable company; a null company and company 0 are different
    /// values.
    /// </summary>
    public class supplierinvoice_templates
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public Nullable<int> int_company { get; set; }
    }

    /// <summary>
    /// Every field besides id is a string. Matching these against other string fields such as
    /// supplierinvoiceview.str_auto_bgiro is plain text comparison, where a dash or space makes
    /// otherwise equal numbers differ.
    /// </summary>
    public class supplier_fraud_list
    {
        public int id { get; set; }
        public string str_supplier_name { get; set; }
        public string str_supplier_company_name { get; set; }
        public string str_organisation_number { get; set; }
        public string str_bgiro { get; set; }
        public string str_pgiro { get; set; }
        public string str_zip_city { get; set; }
        public string str_mailing_address { get; set; }
        public string str_telephone { get; set; }
        public string str_fax { get; set; }
    }

    /// <summary>
    /// A named tab with sort order, access strings, a parameter string and nullable mobile and web
    /// flags.
    /// </summary>
    public class tab
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public string str_listname { get; set; }
        public Nullable<int> int_sort { get; set; }
        /// <summary>
        /// Read and write access are held in two separate strings, str_access and str_access_write,
        /// and nothing in the class ties one to the other.
        /// </summary>
        public string str_access { get; set; }
        public string str_parameters { get; set; }
        public Nullable<int> int_default { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_badgeurl { get; set; }
        public Nullable<int> int_mobile { get; set; }
        public Nullable<int> int_web { get; set; }
        public string str_access_write { get; set; }
    }

    /// <summary>
    /// One time report entry for a work order and salesman on a date.
    /// </summary>
    public class timereport
    {
        public int id { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public string str_description { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public Nullable<int> int_category { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_comment { get; set; }
        public string str_other { get; set; }
        public string str_diary { get; set; }
        /// <summary>
        /// Start and end times are strings while time_date is DateTime?, so working out a duration
        /// means parsing them. int_breakminutes is a separate nullable count.
        /// </summary>
        public string str_starttime { get; set; }
        public string str_endtime { get; set; }
        public Nullable<int> int_mobile { get; set; }
        public Nullable<int> int_nextattester { get; set; }
        public string str_invoicetext { get; set; }
        public Nullable<int> int_vehicle { get; set; }
        /// <summary>
        /// Six separate status timestamps rather than a collection, so code keyed by a status
        /// number must map each of 0 to 5 to its own property.
        /// </summary>
        public Nullable<System.DateTime> time_status0 { get; set; }
        public Nullable<System.DateTime> time_status1 { get; set; }
        public Nullable<System.DateTime> time_status2 { get; set; }
        public Nullable<System.DateTime> time_status3 { get; set; }
        public Nullable<System.DateTime> time_status4 { get; set; }
        public Nullable<System.DateTime> time_status5 { get; set; }
        public Nullable<int> int_breakminutes { get; set; }
        public Nullable<System.DateTime> time_signed { get; set; }
    }

    /// <summary>
    /// Carries every timereport property with the same name and type, plus time_yearmonth, so
    /// values copy field by field without conversion.
    /// </summary>
    public class timereportview
    {
        public int id { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public string str_description { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public Nullable<int> int_category { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_comment { get; set; }
        public string str_other { get; set; }
        public string str_diary { get; set; }
        public string str_starttime { get; set; }
        public string str_endtime { get; set; }
        public Nullable<int> int_mobile { get; set; }
        public Nullable<int> int_nextattester { get; set; }
        public string str_invoicetext { get; set; }
        /// <summary>
        /// A string kept apart from time_date. Changing time_date does not change it.
        /// </summary>
        public string time_yearmonth { get; set; }
        public Nullable<int> int_vehicle { get; set; }
        public Nullable<System.DateTime> time_status0 { get; set; }
        public Nullable<System.DateTime> time_status1 { get; set; }
        public Nullable<System.DateTime> time_status2 { get; set; }
        public Nullable<System.DateTime> time_status3 { get; set; }
        public Nullable<System.DateTime> time_status4 { get; set; }
        public Nullable<System.DateTime> time_status5 { get; set; }
        public Nullable<int> int_breakminutes { get; set; }
        public Nullable<System.DateTime> time_signed { get; set; }
    }

    /// <summary>
    /// A rule row whose match fields are all nullable, pairing them with debit and credit
    /// profit-centre strings.
    /// </summary>
    public class timereportvoucher_condition
    {
        public int id { get; set; }
        public Nullable<int> int_workorder_office { get; set; }
        public Nullable<int> int_workorder_project1 { get; set; }
        public Nullable<int> int_workorder_ordertype { get; set; }
        public Nullable<int> int_salesman_office { get; set; }
        public Nullable<int> int_salesman_category { get; set; }
        public string str_profitcentre_debit { get; set; }
        public string str_profitcentre_credit { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }

    /// <summary>
    /// A batch entry for a work order and article. Unlike timereport, time_date is a string here,
    /// so moving it to a timereport needs parsing.
    /// </summary>
    public class timereport_batch
    {
        public int id { get; set; }
        public string str_username { get; set; }
        public string time_date { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public string str_article_no { get; set; }
        public Nullable<decimal> dec_quantity { get; set; }
        public string str_description { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        /// <summary>
        /// Nullable, so a batch row can exist before any timereport number is recorded on it.
        /// </summary>
        public Nullable<int> int_timereport { get; set; }
    }

    /// <summary>
    /// One article line of a time report, linked by int_timereport, with quantity, unit, sale and
    /// buy prices, and imported values kept in separate str_imported_ fields.
    /// </summary>
    public class timereport_line
    {
        public int id { get; set; }
        public Nullable<int> int_timereport { get; set; }
        public Nullable<int> int_line_no { get; set; }
        public string str_article_no { get; set; }
        public string str_name { get; set; }
        /// <summary>
        /// dec_quantity and dec_adjustedquantity are separate, and int_adjusted is a distinct
        /// nullable flag, so none of the three is derived from the others.
        /// </summary>
        public Nullable<decimal> dec_quantity { get; set; }
        public Nullable<int> int_unit { get; set; }
        public string str_unit { get; set; }
        public Nullable<decimal> dec_price { get; set; }
        public Nullable<decimal> dec_pricebuy { get; set; }
        public Nullable<int> int_producttype { get; set; }
        public Nullable<int> int_exclude { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_imported_articleno { get; set; }
        public string str_imported_name { get; set; }
        public Nullable<int> int_nocost { get; set; }
        /// <summary>
        /// A nullable decimal, so a discount of null and a discount of 0 can both occur and lifted
        /// arithmetic with it yields null.
        /// </summary>
        public Nullable<decimal> dec_discount { get; set; }
        public Nullable<decimal> dec_adjustedquantity { get; set; }
        public Nullable<int> int_adjusted { get; set; }
        public string str_imported_salaryarticleno { get; set; }
        public Nullable<int> int_supplier { get; set; }
        public Nullable<int> int_imported_edinote { get; set; }
        public Nullable<int> int_flags { get; set; }
        public Nullable<int> int_vehicle { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<int> int_copyid { get; set; }
    }

    /// <summary>
    /// A progress record with description, error text and a numeric version.
    /// </summary>
    public class updatehistory
    {
        public int id { get; set; }
        public string str_description { get; set; }
        public Nullable<int> int_progress { get; set; }
        public Nullable<System.DateTime> time_timestamp { get; set; }
        public string str_error { get; set; }
        /// <summary>
        /// decimal compares by value, so 1.10 equals 1.1 and both sort below 1.2.
        /// </summary>
        public Nullable<decimal> dec_version { get; set; }
    }

    /// <summary>
    /// One vehicle, with descriptive fields, ownership numbers, the latest position and telemetry
    /// readings, an optional image and service intervals.
    /// </summary>
    public class vehicle
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public string str_licenseplate { get; set; }
        public string str_brand { get; set; }
        public string str_model { get; set; }
        public string str_modelyear { get; set; }
        public Nullable<int> int_seats { get; set; }
        public string str_color { get; set; }
        public Nullable<int> int_fueltype { get; set; }
        public Nullable<int> int_hook { get; set; }
        public Nullable<int> int_type { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_category { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_office { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public string str_icon { get; set; }
        public string str_description { get; set; }
        public string str_comment { get; set; }
        /// <summary>
        /// The odometer reading is an int? while its time is a string, so the two are stored in
        /// different forms.
        /// </summary>
        public Nullable<int> int_odometer { get; set; }
        public string time_odometer { get; set; }
        public string time_acquired { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public string str_gpsinstaller { get; set; }
        public string time_gpsinstalled { get; set; }
        public string str_gpsplacing { get; set; }
        public Nullable<int> int_gpsunit { get; set; }
        /// <summary>
        /// Latitude, longitude, heading, speed and temperature are decimal?, so each reading can be
        /// missing on its own.
        /// </summary>
        public Nullable<decimal> dec_latitude { get; set; }
        public Nullable<decimal> dec_longitude { get; set; }
        public Nullable<System.DateTime> time_timestamp { get; set; }
        public Nullable<decimal> dec_heading { get; set; }
        public Nullable<decimal> dec_speed { get; set; }
        public Nullable<int> int_flags { get; set; }
        public Nullable<System.DateTime> time_received { get; set; }
        public Nullable<int> int_satellites { get; set; }
        public Nullable<int> int_gsmsignal { get; set; }
        public Nullable<int> int_voltage { get; set; }
        public Nullable<int> int_gpscategorybutton { get; set; }
        public string str_extension { get; set; }
        /// <summary>
        /// An array reference that is null when no image is set; str_image_contenttype is a
        /// separate string that nothing here keeps in step with it.
        /// </summary>
        public byte[] bin_image { get; set; }
        public string str_image_contenttype { get; set; }
        /// <summary>
        /// The distance and month service intervals are independent nullables, so either, both or
        /// neither can be set.
        /// </summary>
        public Nullable<int> int_serviceinterval_km { get; set; }
        public Nullable<int> int_serviceinterval_months { get; set; }
        public Nullable<decimal> dec_temperature { get; set; }
        public Nullable<int> int_vehicleflags { get; set; }
        /// <summary>
        /// int? project fields here, like supplierinvoiceview, unlike the long? ones on
        /// supplierinvoice_line.
        /// </summary>
        public Nullable<int> int_project0 { get; set; }
        public Nullable<int> int_project1 { get; set; }
        public Nullable<int> int_project2 { get; set; }
    }
}
