/*
 * Carries a WorkOrderIds string list only, null until a caller sets it.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class WorkOrderInspections
    {
        public List<string> WorkOrderIds { get; set; }
    }
}
