/*
 * Carries a WorkOrderIds string list and nothing else; it is null by default.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class InstructionsByWorkOrderIds
    {
        public List<string> WorkOrderIds { get; set; }
    }
}
