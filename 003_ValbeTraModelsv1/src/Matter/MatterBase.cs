/*
 * Holds one matter as a flat set of settable properties with no logic or validation. Only Id is
 * non-nullable. Office, company, category, manager and workorder are int? numbers, not object
 * references, so nothing here loads or checks the records they point to. Contact details and the
 * invoice name are free strings with no format enforced.
 */
using ValbeTra.Models.v1.Company;
using ValbeTra.Models.v1.MatterCategory;
using System;
using System.Linq;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Matter
{
    /// <summary>
    /// Derived from the Matter SQL Table
    /// </summary>
    public class MatterBase
    {
        public int Id { get; set; }
        public string Sender { get; set; }
        public string Reference { get; set; }
        public string Object { get; set; }
        public string Apartment { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// The Matter property is a DateTime? with the same name as the namespace segment, which is
        /// allowed because it differs from the enclosing class name MatterBase.
        /// </summary>
        public DateTime? Matter { get; set; }
        public string ContactPerson { get; set; }
        public string ContactPhone { get; set; }
        public string ContactEmail { get; set; }
        public string WorkingSite { get; set; }
        public string City { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        /// <summary>
        /// Closed and Deadline are nullable dates, while Deleted further down is an int?, so the
        /// two kinds of end state are stored differently.
        /// </summary>
        public DateTime? Closed { get; set; }
        public DateTime? Deadline { get; set; }
        public int? Office { get; set; }
        public int? Company { get; set; }
        public int? Category { get; set; }
        public string Comment { get; set; }
        public int? Type { get; set; }
        public int? Manager { get; set; }
        public int? Workorder { get; set; }
        public int? Status { get; set; }
        public string InvoiceName { get; set; }
        public string No { get; set; }
        public int? Deleted { get; set; }
        /// <summary>
        /// Hash is a plain string, and nothing in this class computes or checks it.
        /// </summary>
        public string Hash { get; set; }
    }
}
