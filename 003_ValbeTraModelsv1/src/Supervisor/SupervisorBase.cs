/*
 * Flat record for one supervisor account. It combines contact details, login data, organisational
 * links (Company, Office, Supervisor, Delegate, Group), status fields, presets, supplier-invoice
 * reminder and attest settings, and an optional profile image. All members are independent
 * auto-properties with no validation, so nothing here ties related fields together.
 */
using MelroroEnums.Supervisor.v1;
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Supervisor
{
    public class SupervisorBase
    {
        /// <summary>
        /// Non-nullable, so an unset Id reads as 0, while every other numeric field reads as null.
        /// </summary>
        public int Id { get; set; }
        public string CorporateNo { get; set; }
        public string Name { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Postcode { get; set; }
        public string City { get; set; }
        public string Phone { get; set; }
        public string Mobile { get; set; }
        public string Fax { get; set; }
        public string Email { get; set; }
        public string Comment { get; set; }
        public string Username { get; set; }
        public string Defaultpage { get; set; }
        /// <summary>
        /// Stored exactly as set; this class does no hashing or checking.
        /// </summary>
        public string Password { get; set; }
        public int? Group { get; set; }
        public string Badge { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? Deleted { get; set; }
        public string DeleteReason { get; set; }
        public string PoliceBadge { get; set; }
        public int? Company { get; set; }
        public int? Supervisor { get; set; }
        public string EmployeeNumber { get; set; }
        public int? Office { get; set; }
        public int? HoursPerDay { get; set; }
        public int? StatusId { get; set; }
        public string Status { get; set; }
        public int? StatusSort { get; set; }
        public string StatusReturn { get; set; }
        public string Position { get; set; }
        public int? Delegate { get; set; }
        public string CookieHash { get; set; }
        public string Parameters { get; set; }
        /// <summary>
        /// Raw image bytes. ImageContenttype below carries the matching content type, and callers
        /// must keep the two in step.
        /// </summary>
        public byte[] Image { get; set; }
        public string ImageContenttype { get; set; }
        /// <summary>
        /// Validity and quicklogin expiry values are strings, so their format is not checked here.
        /// </summary>
        public string ValidUntil { get; set; }
        public int? NoPassword { get; set; }
        public string PresetManager { get; set; }
        public string PresetCompany { get; set; }
        public string PresetOffice { get; set; }
        public string PresetProject1 { get; set; }
        public string QuickloginHash { get; set; }
        public string QuickloginValidUntil { get; set; }
        public string LoginIprange { get; set; }
        public int? LastWorkorderNotified { get; set; }
        public int? SupplierInvoiceReminderDays { get; set; }
        public int? AttestLimit { get; set; }
        public int? AttestSupervisor { get; set; }
        public int? SupplierInvoiceWaitingReminderDays { get; set; }
        public int? SupplierInvoiceReminder { get; set; }
        public int? AlcotestRate { get; set; }
        public string GPSSummaryDefaultComment { get; set; }
        /// <summary>
        /// Decimal, unlike the integer HoursPerDay, so fractional weekly hours can be held.
        /// </summary>
        public decimal? HoursPerWeek { get; set; }
    }
}
