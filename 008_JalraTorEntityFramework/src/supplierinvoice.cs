/*
 * Holds one incoming invoice document: the file bytes and size, OCR text, and for most business
 * fields a pair of values, a plain one and a str_auto_ or dec_auto_ one, so the two can be
 * compared or one copied over the other. Six auto fields also have an _old copy, three lock fields
 * name a time, salesman and session, and dates stay strings while money amounts are decimal?.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class supplierinvoice
	{
		public int id { get; set; }
		/// <summary>
		/// The file's bytes, with int_filesize holding the length as int?, which caps at
		/// 2,147,483,647; nothing here keeps the two in step.
		/// </summary>
		public byte[] bin_invoice { get; set; }
		public int? int_filesize { get; set; }
		public string str_filename { get; set; }
		public string str_ocrdata { get; set; }
		public int? int_company { get; set; }
		public int? int_status { get; set; }
		public int? int_documentno { get; set; }
		public string str_type_of_invoice { get; set; }
		public string str_supplier_number { get; set; }
		public string str_supplier_name { get; set; }
		public string str_customer_number { get; set; }
		public string str_invoice_number { get; set; }
		public string str_organisation_number { get; set; }
		public string str_profit_centre { get; set; }
		public string str_project { get; set; }
		public int? int_constructionvat { get; set; }
		public decimal? dec_total { get; set; }
		public decimal? dec_cargo_fee { get; set; }
		public decimal? dec_vat_amount { get; set; }
		public string str_currency_code { get; set; }
		public decimal? dec_currency_rate { get; set; }
		public string str_notes { get; set; }
		public string str_credit_number { get; set; }
		public int? int_ignore_check_invnr { get; set; }
		/// <summary>
		/// time_lock, int_lock_salesman and int_lock_sessionid together describe a lock; setting
		/// only some of them is not detected by this class.
		/// </summary>
		public DateTime? time_lock { get; set; }
		public int? int_project0 { get; set; }
		public int? int_project1 { get; set; }
		public int? int_project2 { get; set; }
		/// <summary>
		/// Invoice, due and delivery dates are strings, so sorting or comparing them compares text
		/// unless callers parse them.
		/// </summary>
		public string str_invoice_date { get; set; }
		public string str_due_date { get; set; }
		public int? int_exported { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		public int? int_lock_salesman { get; set; }
		public int? int_lock_sessionid { get; set; }
		public string str_exporterror { get; set; }
		/// <summary>
		/// Each str_auto_, dec_auto_ or int_auto_ property here matches a plain property above with
		/// the same suffix and type, such as dec_auto_total for dec_total.
		/// </summary>
		public string str_auto_type_of_invoice { get; set; }
		public string str_auto_supplier_number { get; set; }
		public string str_auto_supplier_name { get; set; }
		public string str_auto_customer_number { get; set; }
		public string str_auto_invoice_number { get; set; }
		public string str_auto_organisation_number { get; set; }
		public string str_auto_profit_centre { get; set; }
		public string str_auto_project { get; set; }
		public int? int_auto_constructionvat { get; set; }
		public decimal? dec_auto_total { get; set; }
		public decimal? dec_auto_cargo_fee { get; set; }
		public decimal? dec_auto_vat_amount { get; set; }
		public string str_auto_currency_code { get; set; }
		public decimal? dec_auto_currency_rate { get; set; }
		public string str_auto_invoice_date { get; set; }
		public string str_auto_due_date { get; set; }
		public string str_auto_credit_number { get; set; }
		public int? int_linetemplate { get; set; }
		public string str_tokens { get; set; }
		public int? int_processed_for_training { get; set; }
		public string str_tagged_ocrdata { get; set; }
		/// <summary>
		/// Only six auto fields have an _old twin: invoice number, total, VAT amount, invoice date,
		/// due date and organisation number.
		/// </summary>
		public string str_auto_invoice_number_old { get; set; }
		public decimal? dec_auto_total_old { get; set; }
		public decimal? dec_auto_vat_amount_old { get; set; }
		public string str_auto_invoice_date_old { get; set; }
		public string str_auto_due_date_old { get; set; }
		public string str_auto_organisation_number_old { get; set; }
		public int? int_exclude_for_training { get; set; }
		public string str_proposed_accounts { get; set; }
		public string str_proposed_attesters { get; set; }
		public string str_debug_data { get; set; }
		public string str_hash { get; set; }
		public int? int_automatic_suggestions { get; set; }
		public int? int_email { get; set; }
		public int? int_fraud_score { get; set; }
		public string str_auto_bgiro { get; set; }
		public string str_auto_pgiro { get; set; }
		public string str_auto_orgnr { get; set; }
		public string str_qrdata { get; set; }
		public string str_qrfields { get; set; }
		public int? int_nextattester { get; set; }
		/// <summary>
		/// A nullable Guid kept beside the int id, so a record can carry both identifiers or only
		/// the int one.
		/// </summary>
		public Guid? guid_id { get; set; }
		public string str_comments { get; set; }
		public string str_devoitdata { get; set; }
		public int? int_verifystatus { get; set; }
		public int? int_deleted { get; set; }
		public string str_delivery_date { get; set; }
		public int? int_workorder { get; set; }
	}
}
