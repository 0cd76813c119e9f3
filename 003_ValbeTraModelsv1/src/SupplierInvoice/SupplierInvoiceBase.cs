/*
 * Holds one supplier invoice: the file bytes and size, entered header values, matching
 * Auto-prefixed values, Old-suffixed copies of some Auto values, training and OCR data, lock
 * fields, export state and project links. Entered and Auto fields pair up by name, such as Total
 * and AutoTotal or InvoiceDate and AutoInvoiceDate. Nothing in the class copies between them or
 * keeps them consistent.
 */
using MelroroEnums.Document.v1;
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoice
{
    public class SupplierInvoiceBase
    {
        public int Id { get; set; }
        /// <summary>
        /// Raw file content. FileSize and FileName travel alongside it but are not derived from it
        /// here, so callers must set all three together.
        /// </summary>
        public byte[] Invoice { get; set; }
        public int? FileSize { get; set; }
        public string FileName { get; set; }
        public string OCRdata { get; set; }
        public int? Company { get; set; }
        public int? Status { get; set; }
        public int? DocumentNo { get; set; }
        public string TypeOfInvoice { get; set; }
        public string SupplierNumber { get; set; }
        public string SupplierName { get; set; }
        public string CustomerNumber { get; set; }
        public string InvoiceNumber { get; set; }
        public string OrganisationNumber { get; set; }
        public string ProfitCentre { get; set; }
        public string Project { get; set; }
        public int? ConstructionVAT { get; set; }
        /// <summary>
        /// Amounts use decimal so currency values keep exact fractions; CurrencyRate is decimal as
        /// well.
        /// </summary>
        public decimal? Total { get; set; }
        public decimal? CargoFee { get; set; }
        public decimal? VATAmount { get; set; }
        public string CurrencyCode { get; set; }
        public decimal? CurrencyRate { get; set; }
        public string Notes { get; set; }
        public string CreditNumber { get; set; }
        public int? IgnoreCheckInvnr { get; set; }
        /// <summary>
        /// A lock is described by three fields that are set separately: this time, LockSalesman and
        /// LockSessionid.
        /// </summary>
        public DateTime? Lock { get; set; }
        /// <summary>
        /// These project links are ints, while the Project field above is a string.
        /// </summary>
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
        /// <summary>
        /// Invoice and due dates are strings, unlike Created and Modified, so their format is not
        /// checked here.
        /// </summary>
        public string InvoiceDate { get; set; }
        public string DueDate { get; set; }
        public int? Exported { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? LockSalesman { get; set; }
        public int? LockSessionid { get; set; }
        public string ExportError { get; set; }
        /// <summary>
        /// From here on, each Auto field mirrors an entered field of the same name and type.
        /// </summary>
        public string AutoTypeOfInvoice { get; set; }
        public string AutoSupplierNumber { get; set; }
        public string AutoSupplierName { get; set; }
        public string AutoCustomerNumber { get; set; }
        public string AutoInvoiceNumber { get; set; }
        public string AutoOrganisationNumber { get; set; }
        public string AutoProfitCentre { get; set; }
        public string AutoProject { get; set; }
        public int? AutoConstructionVAT { get; set; }
        public decimal? AutoTotal { get; set; }
        public decimal? AutoCargoFee { get; set; }
        public decimal? AutoVATAmount { get; set; }
        public string AutoCurrencyCode { get; set; }
        public decimal? AutoCurrencyRate { get; set; }
        public string AutoInvoiceDate { get; set; }
        public string AutoDueDate { get; set; }
        public string AutoCreditNumber { get; set; }
        public int? LineTemplate { get; set; }
        public string Tokens { get; set; }
        public int? ProcessedForTraining { get; set; }
        public string TaggedOCRData { get; set; }
        /// <summary>
        /// These Old fields keep a second copy of six Auto values; nothing in this class fills
        /// them.
        /// </summary>
        public string AutoInvoiceNumberOld { get; set; }
        public decimal? AutoTotalOld { get; set; }
        public decimal? AutoVATAmountOld { get; set; }
        public string AutoInvoiceDateOld { get; set; }
        public string AutoDueDateOld { get; set; }
        public string AutoOrganisationNumberOld { get; set; }
        public int? ExcludeForTraining { get; set; }
        public string ProposedAccounts { get; set; }
        public string ProposedAttesters { get; set; }
        public string DebugData { get; set; }
        public string Hash { get; set; }
        public int? AutomaticSuggestions { get; set; }
        public int? Email { get; set; }
        public int? FraudScore { get; set; }
        public string AutoBgiro { get; set; }
        public string AutoPgiro { get; set; }
        public string AutoOrgNr { get; set; }
        public string QRData { get; set; }
        public string QRFields { get; set; }
        public int? NextAttester { get; set; }
        /// <summary>
        /// Nullable, so a missing Guid reads as null rather than Guid.Empty.
        /// </summary>
        public System.Guid? GuidId { get; set; }
        public string Comments { get; set; }
        public string DevoitData { get; set; }
        public int? VerifyStatus { get; set; }
        public int? Deleted { get; set; }
        public string DeliveryDate { get; set; }
        // workorder id
        public int? Workorder { get; set; }
    }
}
