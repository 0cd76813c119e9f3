/*
 * Models one imported supplier as settable properties with no logic or validation. Apart from Id,
 * every member accepts null. Contact, address and payment details are all held as free strings, so
 * no format is checked here.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedSupplier
{
    public class ImportedSupplierBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public string OrganisationNumber { get; set; }
        public string BGiro { get; set; }
        public string PGiro { get; set; }
        public string Telephone { get; set; }
        public string Telephone2 { get; set; }
        public string Number { get; set; }
        public string Name { get; set; }
        public string OurCustomerNumber { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public string MailingAddress { get; set; }
        public string ZipCode { get; set; }
        public string City { get; set; }
        /// <summary>
        /// CodeOfTermsOfPayment and TermsOfPayment are separate strings, and nothing here keeps
        /// them in step with each other.
        /// </summary>
        public string CodeOfTermsOfPayment { get; set; }
        /// <summary>
        /// OCRSupplier and Inactive are int? rather than bool, so any integer or null can be
        /// stored.
        /// </summary>
        public int? OCRSupplier { get; set; }
        public string Document { get; set; }
        public string MailingAddress2 { get; set; }
        public string WWW { get; set; }
        public string Email { get; set; }
        public string PreAcct { get; set; }
        public int? NoDelete { get; set; }
        public string TermsOfPayment { get; set; }
        public int? Inactive { get; set; }
        public Guid? GuidId { get; set; }
    }
}
