/*
 * Describes one template line: an account, a Field string, Multiplier and Add values, a sort
 * position, lock and SPCS flags, a copy-project flag, and project and profit centre strings.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceLineTemplate
{
    public class SupplierInvoiceLineTemplateBase
    {
        public int Id { get; set; }
        public int? Parameters { get; set; }
        public string AccountNumber { get; set; }
        public string Field { get; set; }
        public decimal? Multiplier { get; set; }
        public int? SortIndex { get; set; }
        public int? InsertSPCS { get; set; }
        public int? Locked { get; set; }
        public int? CopyProject { get; set; }
        public string Project { get; set; }
        public string ProfitCentre { get; set; }
        public decimal? Add { get; set; }
    }
}
