/*
 * Gathers one record's project keys, invoice contact details, custom slots, status times and
 * position readings into flat settable properties with no behavior. It shares int_company,
 * int_project0 to int_project2 and str_no with project_customer, so rows of the two can be matched
 * on those values. Some time-named properties are strings while others are DateTime?, so code
 * reading the string ones must parse them itself.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class projectview
	{
		public int id { get; set; }
		public int? int_project0 { get; set; }
		public int? int_project1 { get; set; }
		public int? int_project2 { get; set; }
		public int? int_company { get; set; }
		public string str_jobtype { get; set; }
		public int? int_custom1 { get; set; }
		public string str_workingsite { get; set; }
		public string str_assigner { get; set; }
		public string str_comment { get; set; }
		public string str_invoiceno { get; set; }
		public int? int_status { get; set; }
		public DateTime? time_start { get; set; }
		/// <summary>
		/// Text rather than DateTime? like time_start above, so ordering or range checks on it
		/// compare characters unless the caller parses it first.
		/// </summary>
		public string time_end { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		public string str_corporateno { get; set; }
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
		public string str_notes { get; set; }
		public int? int_debitmethod { get; set; }
		public int? int_price { get; set; }
		public string str_pricelist { get; set; }
		public string str_invoicetext { get; set; }
		public string str_buyername { get; set; }
		public string str_buyerphone { get; set; }
		public int? int_office { get; set; }
		public string str_city { get; set; }
		public string str_project { get; set; }
		/// <summary>
		/// time_lastinvoice and time_latestinvoice further down are both strings, and nothing here
		/// relates or converts them.
		/// </summary>
		public string time_lastinvoice { get; set; }
		public int? int_manager { get; set; }
		public string str_buyeremail { get; set; }
		public string time_latestinvoice { get; set; }
		public string str_freetextsearch { get; set; }
		public decimal? dec_latitude { get; set; }
		public decimal? dec_longitude { get; set; }
		public DateTime? time_timestamp { get; set; }
		public decimal? dec_heading { get; set; }
		public decimal? dec_speed { get; set; }
		public DateTime? time_received { get; set; }
		/// <summary>
		/// Typed int? despite the dec_ prefix, so it holds whole numbers only, while the readings
		/// around it are decimal?.
		/// </summary>
		public int? dec_accuracy { get; set; }
		/// <summary>
		/// Typed decimal? despite the int_ prefix, while the cap on the next line is a whole-number
		/// int?.
		/// </summary>
		public decimal? int_supplierinvoicechargepercent { get; set; }
		public int? int_maxsupplierinvoicecharge { get; set; }
		public string str_xmlcode { get; set; }
		public decimal? dec_temperature { get; set; }
		/// <summary>
		/// Status timestamps exist for 1, 2, 4, 5 and 6; there is no time_status3 property.
		/// </summary>
		public DateTime? time_status1 { get; set; }
		public DateTime? time_status2 { get; set; }
		public DateTime? time_status4 { get; set; }
		public DateTime? time_status5 { get; set; }
		public DateTime? time_status6 { get; set; }
		/// <summary>
		/// int_custom1 sits further up, so with int_custom2 to int_custom9 and str_customtext1 to
		/// str_customtext9 there are nine numeric and nine text custom slots.
		/// </summary>
		public int? int_custom2 { get; set; }
		public int? int_custom3 { get; set; }
		public int? int_custom4 { get; set; }
		public int? int_custom5 { get; set; }
		public int? int_custom6 { get; set; }
		public int? int_custom7 { get; set; }
		public int? int_custom8 { get; set; }
		public int? int_custom9 { get; set; }
		public string str_customtext1 { get; set; }
		public string str_customtext2 { get; set; }
		public string str_customtext3 { get; set; }
		public string str_customtext4 { get; set; }
		public string str_customtext5 { get; set; }
		public string str_customtext6 { get; set; }
		public string str_customtext7 { get; set; }
		public string str_customtext8 { get; set; }
		public string str_customtext9 { get; set; }
		public int? int_terminatedwithoutfinalinvoice { get; set; }
		public int? int_reopenedbysupplierinvoice { get; set; }
	}
}
