/*
 * Value is a list of WorkOrderInspection, each pairing a string WorkOrderId with an int
 * InspectionId; StatusCode and Message accompany it.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{    
    public class WorkOrderInspections : IResponse<List<WorkOrderInspection>>
    {
        public List<WorkOrderInspection> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
