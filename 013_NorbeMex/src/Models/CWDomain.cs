/*
 * Domain record; LoadWorkorders collects DomainId values from the domain response to search work
 * orders across every domain.
 */
namespace NorbeMex.Models
{
    public class CWDomain
    {
        public int DomainId { get; set; }
        public string DomainName { get; set; }
        public string Description { get; set; }
        public string WebTitle { get; set; }
        public string ImageUrl { get; set; }
        public bool EditButtonsOn { get; set; }

    }
}
