/*
 * Profile block of the composite company-data record. It holds an exact employee count and five
 * numbered statement counts, line-of-business and SIC text with codes, and group and parent
 * company details.
 */
using System;

namespace CalraTo.Models
{
    public class ProfileData
    {
        public Int32 employeesQuantityExactNumber { get; set; }
        public Int32 employeesQuantityFinancialStatement1 { get; set; }
        public Int32 employeesQuantityFinancialStatement2 { get; set; }
        public Int32 employeesQuantityFinancialStatement3 { get; set; }
        public Int32 employeesQuantityFinancialStatement4 { get; set; }
        public Int32 employeesQuantityFinancialStatement5 { get; set; }
        public string primaryLineOfBusinessText { get; set; }
        public string primaryLineOfBusinessCode { get; set; }
        public string sicText { get; set; }
        public string sictCode { get; set; }
        public string bisnodeBranch { get; set; }
        public Int32 groupRelationshipCode { get; set; }
        public string groupRelationship { get; set; }
        /// <summary>
        /// The identifier fields and groupEmployeesQuantity are typed object, so Json.NET stores
        /// any JSON value there, whether number, string or null.
        /// </summary>
        public object ultimateParentCompanyDunsNumber { get; set; }
        public object ultimateParentCompanyRegistrationNumber { get; set; }
        public string ultimateParentCompanyName { get; set; }
        public string ultimateParentCompanyCountryCode { get; set; }
        public object parentCompanyDunsNumber { get; set; }
        public object parentCompanyCountryRegistrationNumber { get; set; }
        public string parentCompanyName { get; set; }
        public string parentCompanyCountryCode { get; set; }
        public object groupEmployeesQuantity { get; set; }
    }
}
