/*
 * Holds a WOTemplateIds string list; no default instance is created.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrderTemplate
{
    public class CustomFields
    {
        public List<string> WOTemplateIds { get; set; }
    }
}
