/*
 * Holds one device record: identity strings, company and status, the latest position and readings,
 * minimum, average and maximum statistics, and contract, invoicing and server login fields. Every
 * property is settable and none carries logic.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gpsunit
    {
        public int id { get; set; }
        public string str_imei { get; set; }
        public string str_mobile { get; set; }
        public string str_sim { get; set; }
        public string str_firmware { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_comment { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        /// <summary>
        /// These position fields repeat gps's names and types, so a sample's values can be assigned
        /// here directly without conversion.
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
        /// <summary>
        /// The minimum, average and maximum figures are separate nullable ints that nothing here
        /// recomputes or orders, so this class does not guarantee minimum ≤ average ≤ maximum.
        /// </summary>
        public Nullable<int> int_minsatellites { get; set; }
        public Nullable<int> int_avgsatellites { get; set; }
        public Nullable<int> int_maxsatellites { get; set; }
        public Nullable<int> int_mingsmsignal { get; set; }
        public Nullable<int> int_avggsmsignal { get; set; }
        public Nullable<int> int_maxgsmsignal { get; set; }
        public Nullable<int> int_minvoltage { get; set; }
        public Nullable<int> int_avgvoltage { get; set; }
        public Nullable<int> int_maxvoltage { get; set; }
        public Nullable<System.DateTime> time_lastflankignitionoff { get; set; }
        public Nullable<int> int_lastignitionoffvoltage { get; set; }
        public Nullable<System.DateTime> time_lastzerovoltage { get; set; }
        public Nullable<int> int_operator { get; set; }
        /// <summary>
        /// time_sent, the contract dates, time_invoiced_until and time_start_fee_invoiced are
        /// strings, not DateTime, so comparing them as dates requires parsing them first.
        /// </summary>
        public string time_sent { get; set; }
        public Nullable<int> int_installer { get; set; }
        public Nullable<int> int_model { get; set; }
        public string time_contract_start { get; set; }
        public string time_contract_end { get; set; }
        /// <summary>
        /// int_monthly_fee and int_start_fee are whole-number ints, so they cannot hold fractional
        /// amounts.
        /// </summary>
        public Nullable<int> int_monthly_fee { get; set; }
        public Nullable<int> int_invoice_interval_months { get; set; }
        public string time_invoiced_until { get; set; }
        public Nullable<int> int_workorder_invoice { get; set; }
        public Nullable<int> int_invoice_offset { get; set; }
        /// <summary>
        /// int_contract_months and int_invoice_interval_months are nullable, so a null or zero
        /// interval must be guarded before dividing by it or stepping dates with it.
        /// </summary>
        public Nullable<int> int_contract_months { get; set; }
        public Nullable<int> int_server { get; set; }
        public string str_login { get; set; }
        public string str_password { get; set; }
        public Nullable<System.DateTime> time_firmware { get; set; }
        public Nullable<int> int_start_fee { get; set; }
        public string time_start_fee_invoiced { get; set; }
        public Nullable<int> int_start_fee_preinvoice { get; set; }
        public Nullable<int> int_workorder_installation { get; set; }
        public Nullable<decimal> dec_temperature { get; set; }
        public Nullable<int> int_received_server { get; set; }
        public Nullable<int> int_reseller { get; set; }
        public string str_name { get; set; }
        /// <summary>
        /// str_name and str_icon are nullable text, so display code needs a fallback when they are
        /// null.
        /// </summary>
        public string str_icon { get; set; }
    }
}
