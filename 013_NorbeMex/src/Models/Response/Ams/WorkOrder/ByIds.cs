/*
 * Result holder whose Value lists WorkOrderBase records, all sharing one StatusCode and one
 * Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class ByIds : IResponse<List<WorkOrderBase>>
    {
        public List<WorkOrderBase> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
