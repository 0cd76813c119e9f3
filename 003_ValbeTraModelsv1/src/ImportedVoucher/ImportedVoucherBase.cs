/*
 * Holds one imported voucher row as settable properties with no logic or validation. Date and
 * YearId are strings, while the amount is a nullable decimal.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedVoucher
{
    public class ImportedVoucherBase
    {
        public int Id { get; set; }
        public int? DocumentNo { get; set; }
        public string Type { get; set; }
        public int? Company { get; set; }
        public string Date { get; set; }
        public string Info { get; set; }
        public decimal? Sum { get; set; }
        /// <summary>
        /// The numbered project fields are int? values kept alongside the string Project, and this
        /// class does not keep them consistent.
        /// </summary>
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
        public string YearId { get; set; }
        public int? Verification { get; set; }
        public int? Row { get; set; }
        public int? NoDelete { get; set; }
        public string AccountNumber { get; set; }
        /// <summary>
        /// Deleted and NoDelete are both int?, so any integer or null is accepted.
        /// </summary>
        public int? Deleted { get; set; }
        public Guid? GuidId { get; set; }
        public string Project { get; set; }
    }
}
