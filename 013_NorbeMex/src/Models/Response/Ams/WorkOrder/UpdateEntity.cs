/*
 * Value is a single WorkOrderEntity, next to a StatusCode Status and a Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class UpdateEntity : IResponse<WorkOrderEntity>
    {
        public WorkOrderEntity Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
