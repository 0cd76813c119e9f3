/*
 * Financial block of the composite company-data record. It holds a rating, a turnover interval,
 * and five numbered slots each for annual report period, turnover and result after financial
 * items.
 */
using System;

namespace CalraTo.Models
{
    public class FinancialData
    {
        public string rating { get; set; }
        public Int32 turnoverInterval { get; set; }
        public string annualReportPeriod1 { get; set; }
        public string annualReportPeriod2 { get; set; }
        public string annualReportPeriod3 { get; set; }
        public string annualReportPeriod4 { get; set; }
        public string annualReportPeriod5 { get; set; }
        public Int32 turnover1 { get; set; }
        public Int32 turnover2 { get; set; }
        public Int32 turnover3 { get; set; }
        public Int32 turnover4 { get; set; }
        public Int32 turnover5 { get; set; }
        public Int32 resultAfterFinancialItems1 { get; set; }
        public Int32 resultAfterFinancialItems2 { get; set; }
        public Int32 resultAfterFinancialItems3 { get; set; }
        public Int32 resultAfterFinancialItems4 { get; set; }
        public Int32 resultAfterFinancialItems5 { get; set; }
        /// <summary>
        /// These two dates are non-nullable, so a missing JSON value leaves DateTime.MinValue and a
        /// JSON null makes Json.NET throw.
        /// </summary>
        public DateTime ratingDateLatestChange { get; set; }
        public DateTime claimOnBankruptCompaniesDate { get; set; }
    }
}
