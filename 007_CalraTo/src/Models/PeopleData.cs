/*
 * Decision-maker block of the composite company-data record. It holds a name and a title for each
 * of eight roles: top manager, financial, sales, production, human resources, purchase, IT and
 * marketing. All values are plain strings.
 */
namespace CalraTo.Models
{
    public class PeopleData
    {
        public string decisionMakerTopManagerName { get; set; }
        public string decisionMakerTopManagerTitle { get; set; }
        public string decisionMakerFinancialName { get; set; }
        public string decisionMakerFinancialTitle { get; set; }
        public string decisionMakerSalesName { get; set; }
        public string decisionMakerSalesTitle { get; set; }
        public string decisionMakerProductionName { get; set; }
        public string decisionMakerProductionTitle { get; set; }
        public string decisionMakerHumanResourceName { get; set; }
        public string decisionMakerHumanResourceTitle { get; set; }
        public string decisionMakerPurchaseName { get; set; }
        public string decisionMakerPurchaseTitle { get; set; }
        public string decisionMakerItName { get; set; }
        public string decisionMakerItTitle { get; set; }
        public string decisionMakerMarketingName { get; set; }
        public string decisionMakerMarketingTitle { get; set; }
    }
}
