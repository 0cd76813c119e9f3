/*
 * Composite company-data record made of general, profile, people and financial blocks.
 */
namespace CalraTo.Models
{
    public class Soliditet 
    {
        public GeneralData generalData { get; set; }
        public ProfileData profileData { get; set; }
        public PeopleData peopleData { get; set; }
        public FinancialData financialData { get; set; }
    }
}
