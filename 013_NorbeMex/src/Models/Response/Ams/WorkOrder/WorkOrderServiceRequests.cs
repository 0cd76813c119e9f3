/*
 * Response wrapper implementing IResponse whose Value is a list of RequestWorkOrder records,
 * alongside a StatusCode and a Message string.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class WorkOrderServiceRequests : IResponse<List<RequestWorkOrder>>
    {
        public List<RequestWorkOrder> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
