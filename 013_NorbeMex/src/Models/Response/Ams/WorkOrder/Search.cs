/*
 * Value lists strings only, unlike SearchObject, whose Value holds full WorkOrderBase records.
 */
using NorbeMex.Enums;
using System.Collections.Generic;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class Search : IResponse<List<string>>
    {
        public List<string> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
