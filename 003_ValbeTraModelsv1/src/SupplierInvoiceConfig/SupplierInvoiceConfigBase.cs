/*
 * Holds company-linked supplier invoice settings: a No string, a project and account, a charge
 * percent with a MaxCharge cap, an overhead percent, an article number and an exclude flag.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SupplierInvoiceConfig
{
    public class SupplierInvoiceConfigBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public string No { get; set; }
        public int? Project { get; set; }
        public string AccountNumber { get; set; }
        public decimal? ChargePercent { get; set; }
        public decimal? MaxCharge { get; set; }
        public decimal? OverHeadPercent { get; set; }
        public string ArticleNo { get; set; }
        public int? Exclude { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
