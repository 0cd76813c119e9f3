/*
 * Holds work order ids as strings, unlike the integer ids used elsewhere.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class WorkOrderAttachments
    {
        public List<string> WorkOrderIds { get; set; }
    }
}
