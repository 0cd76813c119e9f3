/*
 * Holds a WorkOrderBase list as Value; Status and Message describe the call as a whole, not each
 * entry.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class Close : IResponse<List<WorkOrderBase>>
    {
        public List<WorkOrderBase> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
