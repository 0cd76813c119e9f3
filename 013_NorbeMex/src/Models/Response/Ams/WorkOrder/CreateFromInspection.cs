/*
 * Carries work orders as a WorkOrderBase list in Value, alongside a StatusCode and a Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class CreateFromInspection : IResponse<List<WorkOrderBase>>
    {
        public List<WorkOrderBase> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
