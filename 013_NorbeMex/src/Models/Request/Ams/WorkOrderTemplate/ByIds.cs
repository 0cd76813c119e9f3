/*
 * Holds WOTemplateIds strings plus two nullable flags, IncludeComments and IncludeInstructions,
 * each true, false or unset.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrderTemplate
{
    public class ByIds
    {
        public bool? IncludeComments { get; set; }
        public bool? IncludeInstructions { get; set; }
        public List<string> WOTemplateIds { get; set; }
    }
}
