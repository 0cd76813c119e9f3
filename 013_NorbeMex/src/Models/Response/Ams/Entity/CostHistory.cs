/*
 * Response wrapper implementing IResponse whose Value is a list of WorkOrderCostSummary records,
 * plus a StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class CostHistory : IResponse<List<WorkOrderCostSummary>>
    {
        public List<WorkOrderCostSummary> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
