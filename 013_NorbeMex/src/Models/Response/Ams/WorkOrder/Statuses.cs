/*
 * Value is a CodeDesc list, whereas WorkOrderBase.Status itself is a plain string.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class Statuses : IResponse<List<CodeDesc>>
    {
        public List<CodeDesc> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
