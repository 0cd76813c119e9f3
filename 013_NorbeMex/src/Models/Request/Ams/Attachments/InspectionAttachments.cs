/*
 * Holds a list of integer inspection ids whose attachments are wanted.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class InspectionAttachments
    {
        public List<int> InspectionIds { get; set; }
    }
}
