/*
 * Result holder whose Value is a list of WorkOrderEntity objects, returned with a StatusCode and a
 * Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class AddEntities : IResponse<List<WorkOrderEntity>>
    {
        public List<WorkOrderEntity> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
