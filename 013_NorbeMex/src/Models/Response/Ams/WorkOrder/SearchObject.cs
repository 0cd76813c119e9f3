/*
 * Value holds full WorkOrderBase records as a list, with a StatusCode and a Message for the
 * outcome.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class SearchObject : IResponse<List<WorkOrderBase>>
    {
        public List<WorkOrderBase> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
