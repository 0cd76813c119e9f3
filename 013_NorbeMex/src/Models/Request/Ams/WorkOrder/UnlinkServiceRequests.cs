/*
 * Same shape as LinkServiceRequests: string WorkOrderId plus integer RequestIds list.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class UnlinkServiceRequests
    {
        public List<int> RequestIds { get; set; }
        public string WorkOrderId { get; set; }
    }
}
