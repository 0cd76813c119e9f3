/*
 * Same shape as LinkInspections: string WorkOrderId plus integer InspectionIds list.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class UnlinkInspections
    {
        public List<int> InspectionIds { get; set; }
        public string WorkOrderId { get; set; }
    }
}
