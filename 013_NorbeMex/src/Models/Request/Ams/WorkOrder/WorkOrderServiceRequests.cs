/*
 * Holds just a WorkOrderIds string list, with no default instance created.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class WorkOrderServiceRequests
    {
        public List<string> WorkOrderIds { get; set; }
    }
}
