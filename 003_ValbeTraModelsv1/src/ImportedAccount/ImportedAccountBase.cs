/*
 * Holds an imported account number and text for a company, with GuidId, timestamps and several
 * nullable int flags.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedAccount
{
    public class ImportedAccountBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public string Number { get; set; }
        public string Text { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        /// <summary>
        /// ProjectAllowed, ProfitCentreAllowed, NoDelete and Inactive are nullable ints, not bools,
        /// so null stays distinct from any set value.
        /// </summary>
        public int? ProjectAllowed { get; set; }
        public int? ProfitCentreAllowed { get; set; }
        public int? NoDelete { get; set; }
        public Guid? GuidId { get; set; }
        public int? Inactive { get; set; }
    }
}
