/*
 * Holds an imported customer for a company: numbers, invoice name and contact details, price list,
 * payment terms, discount and bookkeeping references, project links and several nullable int
 * flags.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedCustomer
{
    public class ImportedCustomerBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public string No { get; set; }
        public string CorporateNo { get; set; }
        public string Assigner { get; set; }
        public string InvoiceName { get; set; }
        /// <summary>
        /// Invoice address, postcode, city, phone, mobile, fax and email are free strings with no
        /// format checks here.
        /// </summary>
        public string InvoiceAddress1 { get; set; }
        public string InvoiceAddress2 { get; set; }
        public string InvoicePostcode { get; set; }
        public string InvoiceCity { get; set; }
        public string InvoicePhone { get; set; }
        public string PriceList { get; set; }
        public string InvoiceMobile { get; set; }
        public string InvoiceFax { get; set; }
        public string InvoiceEmail { get; set; }
        public string Comment { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? BuildService { get; set; }
        public string DiscountAgreement { get; set; }
        public int? NoDelete { get; set; }
        public string PayCond { get; set; }
        public string VatNo { get; set; }
        /// <summary>
        /// EInvoiceEnabled, Inactive, BuildService, NoDelete and PrintOptionInvoice are nullable
        /// ints, so null stays distinct from any stored value.
        /// </summary>
        public int? EInvoiceEnabled { get; set; }
        public int? Inactive { get; set; }
        public Guid? GuidId { get; set; }
        public string ElectronicReference { get; set; }
        /// <summary>
        /// Project0, Project1 and Project2 are three separate nullable ints rather than a
        /// collection, so adding a fourth slot needs a new property.
        /// </summary>
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
        public string CustomerCategory { get; set; }
        public int? PrintOptionInvoice { get; set; }
        public string CustomerNotes { get; set; }
        public string BookkeepingTemplate { get; set; }
    }
}
