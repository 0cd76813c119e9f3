/*
 * Holds workorder and salesman fields (office, project, order type, category) alongside debit and
 * credit profit centre strings, all nullable. No matching logic lives here.
 */
using MelroroEnums.Document.v1;
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.TimereportVoucherCondition
{
    public class TimereportVoucherConditionBase
    {
        public int Id { get; set; }
        public int? WorkorderOffice { get; set; }
        public int? WorkorderProject1 { get; set; }
        public int? WorkorderOrdertype { get; set; }
        public int? SalesmanOffice { get; set; }
        public int? SalesmanCategory { get; set; }
        public string ProfitCentreDebit { get; set; }
        public string ProfitCentreCredit { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
