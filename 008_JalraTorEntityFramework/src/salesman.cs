/*
 * Holds a user account record that mixes contact details, login data, status, presets, attest
 * settings and working-hour figures in settable properties without behavior. Its properties from
 * id through dec_hoursperweek match supervisor by name, type and order, so a copy between the two
 * by property name carries those values; the properties after that exist only here. Several
 * time-named values, such as time_validuntil and time_quicklogin_validuntil, are strings, so any
 * expiry check must parse them first.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class salesman
	{
		public int id { get; set; }
		public string str_corporateno { get; set; }
		public string str_name { get; set; }
		public string str_address1 { get; set; }
		public string str_address2 { get; set; }
		public string str_postcode { get; set; }
		public string str_city { get; set; }
		public string str_phone { get; set; }
		public string str_mobile { get; set; }
		public string str_fax { get; set; }
		public string str_email { get; set; }
		public string str_comment { get; set; }
		public string str_username { get; set; }
		public string str_defaultpage { get; set; }
		public string pwd_password { get; set; }
		public int? int_group { get; set; }
		public string str_badge { get; set; }
		public DateTime? time_created { get; set; }
		public DateTime? time_modified { get; set; }
		public int? int_deleted { get; set; }
		public string str_deletereason { get; set; }
		public string str_policebadge { get; set; }
		public int? int_company { get; set; }
		public int? int_supervisor { get; set; }
		public string str_employeenumber { get; set; }
		public int? int_office { get; set; }
		/// <summary>
		/// A whole-number int?, while dec_hoursperweek and dec_hoursperday1 to dec_hoursperday7
		/// further down are decimal?, so fractional hours can only be kept in those.
		/// </summary>
		public int? int_hoursperday { get; set; }
		public int? int_status { get; set; }
		public string str_status { get; set; }
		public int? int_statussort { get; set; }
		public string time_statusreturn { get; set; }
		public string str_position { get; set; }
		public int? int_delegate { get; set; }
		public string str_cookiehash { get; set; }
		public string str_parameters { get; set; }
		/// <summary>
		/// Raw image bytes; their type is held separately in str_image_contenttype, and nothing
		/// here sets or checks the two together.
		/// </summary>
		public byte[] bin_image { get; set; }
		public string str_image_contenttype { get; set; }
		public string time_validuntil { get; set; }
		public int? int_nopassword { get; set; }
		public string str_preset_manager { get; set; }
		public string str_preset_company { get; set; }
		public string str_preset_office { get; set; }
		public string str_preset_project1 { get; set; }
		public string str_quicklogin_hash { get; set; }
		public string time_quicklogin_validuntil { get; set; }
		public string str_login_iprange { get; set; }
		public int? int_lastworkordernotified { get; set; }
		public int? int_supplierinvoicereminderdays { get; set; }
		public int? int_attestlimit { get; set; }
		public int? int_attestsupervisor { get; set; }
		public int? int_supplierinvoicewaitingreminderdays { get; set; }
		public int? int_supplierinvoicereminder { get; set; }
		public int? int_alcotestrate { get; set; }
		public string str_gpssummary_default_comment { get; set; }
		public decimal? dec_hoursperweek { get; set; }
		public int? int_category { get; set; }
		/// <summary>
		/// Seven per-day hour values, dec_hoursperday1 to dec_hoursperday7, kept beside
		/// dec_hoursperweek; no rule here ties their sum to the weekly figure.
		/// </summary>
		public decimal? dec_hoursperday1 { get; set; }
		public decimal? dec_hoursperday2 { get; set; }
		public decimal? dec_hoursperday3 { get; set; }
		public decimal? dec_hoursperday4 { get; set; }
		public decimal? dec_hoursperday5 { get; set; }
		public decimal? dec_hoursperday6 { get; set; }
		public decimal? dec_hoursperday7 { get; set; }
		public int? int_salarytype { get; set; }
		public int? int_supplierinvoice_ocrnameattestexclude { get; set; }
	}
}
