/*
 * Pairs a string WorkOrderId with a list of integer RequestIds, both null until set.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class LinkServiceRequests
    {
        public List<int> RequestIds { get; set; }
        public string WorkOrderId { get; set; }
    }
}
