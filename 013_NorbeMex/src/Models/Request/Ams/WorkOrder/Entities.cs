/*
 * Holds a non-nullable GetGisData flag, false by default, one WorkOrderId and a WorkOrderIds list.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class Entities
    {
        public bool GetGisData { get; set; }
        public string WorkOrderId { get; set; }
        public List<string> WorkOrderIds { get; set; }
    }
}
