/*
 * Value is a WorkOrderEntity list, the same Value type AddEntities uses, with a StatusCode and
 * Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class Entities : IResponse<List<WorkOrderEntity>>
    {
        public List<WorkOrderEntity> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
