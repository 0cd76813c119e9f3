/*
 * General block of the composite company-data record: registration numbers, names, postal and
 * visiting addresses, phone, homepage and regional names.
 */
using System;

namespace CalraTo.Models
{
    public class GeneralData
    {
        /// <summary>
        /// The registration number is Int64 and the postal codes are Int32, so they accept only
        /// numeric JSON and lose any leading zeros. countyName is object and takes any JSON value.
        /// </summary>
        public Int64 countryRegistrationNumber { get; set; }
        public Int32 cfarNumber { get; set; }
        public string conditionCode { get; set; }
        public string companyName { get; set; }
        public string brancheCompanyName { get; set; }
        public string registeredCompanyName { get; set; }
        public string postalAddress { get; set; }
        public Int32 postalCode { get; set; }
        public string townName { get; set; }
        public string visitingAddress { get; set; }
        public Int32 visitingAddressPostalCode { get; set; }
        public string visitingAddressTownName { get; set; }
        public string telephoneNumber { get; set; }
        public string homepageUrl { get; set; }
        public string municipalityName { get; set; }
        public object countyName { get; set; }
        public string countryName { get; set; }
        public string headquarterOrBranch { get; set; }
        public string directMarketingBlockCode { get; set; }
    }
}
