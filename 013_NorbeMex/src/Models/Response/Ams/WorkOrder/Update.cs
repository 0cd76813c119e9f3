/*
 * Value is one WorkOrderBase rather than a list, with a StatusCode and a Message.
 */
using NorbeMex.Enums;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class Update : IResponse<WorkOrderBase>
    {
        public WorkOrderBase Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
