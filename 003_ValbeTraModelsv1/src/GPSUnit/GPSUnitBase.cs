/*
 * Holds one GPS unit record: device identity and SIM details, its latest position and signal
 * readings, minimum, average and maximum statistics, and contract and invoicing settings, all as
 * plain properties with no logic.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSUnit
{
    public class GPSUnitBase
    {
        public int Id { get; set; }
        public string IMEI { get; set; }
        public string Mobile { get; set; }
        public string SIM { get; set; }
        public string Firmware { get; set; }
        public int? Company { get; set; }
        public string Comment { get; set; }
        public int? Status { get; set; }
        /// <summary>
        /// Deleted and Status are nullable ints, so null stays distinct from any stored value; no
        /// set of allowed values is defined here.
        /// </summary>
        public int? Deleted { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        /// <summary>
        /// Latitude through Voltage repeat the position fields of GPSBase by name, but no code here
        /// copies values between the two types.
        /// </summary>
        public decimal? Latitude { get; set; }
        public decimal? Longitude { get; set; }
        public DateTime? TimeStamp { get; set; }
        public decimal? Heading { get; set; }
        public decimal? Speed { get; set; }
        public int? Flags { get; set; }
        public DateTime? Received { get; set; }
        public int? Satellites { get; set; }
        public int? GSMsignal { get; set; }
        public int? Voltage { get; set; }
        /// <summary>
        /// Each Min, Avg and Max triple is set from outside; the type computes no averages and
        /// enforces no Min &lt;= Avg &lt;= Max order.
        /// </summary>
        public int? MinSatellites { get; set; }
        public int? AvgSatellites { get; set; }
        public int? MaxSatellites { get; set; }
        public int? MinGSMsignal { get; set; }
        public int? AvgGSMsignal { get; set; }
        public int? MaxGSMsignal { get; set; }
        public int? MinVoltage { get; set; }
        public int? AvgVoltage { get; set; }
        public int? MaxVoltage { get; set; }
        public DateTime? LastFlankIgnitionOff { get; set; }
        public int? LastIgnitionOffVoltage { get; set; }
        public DateTime? LastZeroVoltage { get; set; }
        public int? Operator { get; set; }
        public string Sent { get; set; }
        public int? Installer { get; set; }
        public int? Model { get; set; }
        /// <summary>
        /// ContractStart, ContractEnd, InvoicedUntil, Sent and StartFeeInvoiced are strings, so any
        /// date in them is neither parsed nor checked here.
        /// </summary>
        public string ContractStart { get; set; }
        public string ContractEnd { get; set; }
        public int? MonthlyFee { get; set; }
        public int? InvoiceIntervalMonths { get; set; }
        public string InvoicedUntil { get; set; }
        public int? WorkorderInvoice { get; set; }
        public int? InvoiceOffset { get; set; }
        public int? ContractMonths { get; set; }
        public int? Server { get; set; }
        public string Login { get; set; }
        public string Password { get; set; }
        public DateTime? FirmwareDate { get; set; }
        public int? StartFee { get; set; }
        public string StartFeeInvoiced { get; set; }
        public int? StartFeePreInvoice { get; set; }
        public int? WorkorderInstallation { get; set; }
        public decimal? Temperature { get; set; }
        public int? ReceivedServer { get; set; }
        public int? Reseller { get; set; }
        public string Name { get; set; }
        public string Icon { get; set; }
    }
}
