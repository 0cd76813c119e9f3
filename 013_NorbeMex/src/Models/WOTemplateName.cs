/*
 * Shares WOTemplateId, Description, WOCategory and ApplyToEntity with WOTemplateBase and adds an
 * IsTemplateClass flag.
 */
namespace NorbeMex.Models
{
    public class WOTemplateName
    {
        public string WOTemplateId { get; set; }
        public string Description { get; set; }
        public string WOCategory { get; set; }
        public bool IsTemplateClass { get; set; }
        public string ApplyToEntity { get; set; }
    }
}
