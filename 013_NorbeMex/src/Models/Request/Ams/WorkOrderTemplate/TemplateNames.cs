/*
 * Holds a Category string, an EntityTypes list and two nullable flags, AllDomainTemplates and
 * OnlyCanCreate, each true, false or unset.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrderTemplate
{
    public class TemplateNames
    {
        public bool? AllDomainTemplates { get; set; }
        public string Category { get; set; }
        public List<string> EntityTypes { get; set; }
        public bool? OnlyCanCreate { get; set; }
    }
}
