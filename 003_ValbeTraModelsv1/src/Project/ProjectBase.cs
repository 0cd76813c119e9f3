/*
 * Flat project record keyed by Id and by the three-part Project0, Project1, Project2 number, with
 * customer, invoice-address, buyer, pricing, position, status-date and custom fields. It holds no
 * logic. ProjectGraph extends it with a work-order list matched on the three parts, and
 * WorkorderBase repeats many of the same fields, such as the invoice address, buyer, position and
 * custom slots.
 */
using ValbeTra.Models.Attributes;
using System;

namespace ValbeTra.Models.v1.Project
{
    /// <summary>
    /// ProjectNumber is stored as given; nothing here builds it from Project0, Project1 and
    /// Project2, so changing one part alone leaves it stale.
    /// </summary>
    public class ProjectBase
    {
        /// <summary>
        /// PK
        /// </summary>
        [OrderBy(true)]
        public int Id { get; set; }

        /// <summary>
        /// FK
        /// </summary>
        public int? Project0 { get; set; }

        /// <summary>
        /// FK
        /// </summary>
        public int? Project1 { get; set; }

        /// <summary>
        /// FK
        /// </summary>
        public int? Project2 { get; set; }

        /// <summary>
        /// FK
        /// </summary>
        public int? Company { get; set; }

        public string Jobtype { get; set; }

        /// <summary>
        /// Workingsite, Assigner, Comment and ProjectNumber are the four properties marked Default;
        /// Id carries OrderBy(true) instead.
        /// </summary>
        [Default]
        public string Workingsite { get; set; }

        [Default]
        public string Assigner { get; set; }

        [Default]
        public string Comment { get; set; }

        public string InvoiceNo { get; set; }

        public int? Status { get; set; }

        public DateTime? Start { get; set; }

        /// <summary>
        /// End is a string while Start above is DateTime?, so comparing the two needs parsing
        /// first.
        /// </summary>
        public string End { get; set; }

        public DateTime? Created { get; set; }

        public DateTime? Modified { get; set; }

        public string CorporateNo { get; set; }

        public string InvoiceMarking { get; set; }

        public string InvoiceName { get; set; }

        public string InvoiceAddress1 { get; set; }

        public string InvoiceAddress2 { get; set; }

        public string InvoicePostcode { get; set; }

        public string InvoiceCity { get; set; }

        public string InvoicePhone { get; set; }

        public string InvoiceMobile { get; set; }

        public string InvoiceFax { get; set; }

        public string InvoiceEmail { get; set; }

        public string No { get; set; }

        public string Notes { get; set; }

        public int? DebitMethod { get; set; }

        /// <summary>
        /// Price is an int? code while PriceList is free text; WorkorderBase documents its Price,
        /// Debitmethod and Pricelist as alternatives to one another.
        /// </summary>
        public int? Price { get; set; }

        public string PriceList { get; set; }

        public string InvoiceText { get; set; }

        public string BuyerName { get; set; }

        public string BuyerPhone { get; set; }

        public int? Office { get; set; }

        public string City { get; set; }

        public int? Manager { get; set; }

        public string BuyerEmail { get; set; }

        public string FreeTextSearch { get; set; }

        public decimal? Latitude { get; set; }

        public decimal? Longitude { get; set; }

        public DateTime? TimeStamp { get; set; }

        public decimal? Heading { get; set; }

        public decimal? Speed { get; set; }

        public DateTime? Received { get; set; }

        public int? Accuracy { get; set; }

        /// <summary>
        /// A decimal percentage beside the int cap in MaxSupplierInvoiceCharge; nothing in this
        /// class applies either one to an amount.
        /// </summary>
        public decimal? SupplierInvoiceChargePercent { get; set; }

        public int? MaxSupplierInvoiceCharge { get; set; }

        public string XmlCode { get; set; }

        public decimal? Temperature { get; set; }

        /// <summary>
        /// Five status dates: Ongoing, Completed, Billing, Canceled and Invoiced. WorkorderBase
        /// also has OnHold, New and Undefined, which this record lacks.
        /// </summary>
        public DateTime? StatusOngoing { get; set; }

        public DateTime? StatusCompleted { get; set; }

        public DateTime? StatusBilling { get; set; }

        public DateTime? StatusCanceled { get; set; }

        public DateTime? StatusInvoiced { get; set; }

        /// <summary>
        /// Nine int slots and the nine string slots below use the same names as in WorkorderBase.
        /// </summary>
        public int? Custom1 { get; set; }

        public int? Custom2 { get; set; }

        public int? Custom3 { get; set; }

        public int? Custom4 { get; set; }

        public int? Custom5 { get; set; }

        public int? Custom6 { get; set; }

        public int? Custom7 { get; set; }

        public int? Custom8 { get; set; }

        public int? Custom9 { get; set; }

        public string Customtext1 { get; set; }

        public string Customtext2 { get; set; }

        public string Customtext3 { get; set; }

        public string Customtext4 { get; set; }

        public string Customtext5 { get; set; }

        public string Customtext6 { get; set; }

        public string Customtext7 { get; set; }

        public string Customtext8 { get; set; }

        public string Customtext9 { get; set; }

        /// <summary>
        /// Concatenation Project0, Project1, Project2
        /// </summary>
        [Default]
        public string ProjectNumber { get; set; }

        public int? TerminatedWithoutFinalInvoice { get; set; }
    }
}
