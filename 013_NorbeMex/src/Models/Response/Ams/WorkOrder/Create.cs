/*
 * Value is a WorkOrderBase list rather than one record, paired with a StatusCode and a Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class Create : IResponse<List<WorkOrderBase>>
    {
        public List<WorkOrderBase> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
