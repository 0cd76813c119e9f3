/*
 * Result holder carrying a single WorkOrderBase as Value, with StatusCode and Message.
 */
using NorbeMex.Enums;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class ById : IResponse<WorkOrderBase>
    {
        public WorkOrderBase Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
