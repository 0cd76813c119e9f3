/*
 * Value is a string-to-string dictionary, whereas WorkOrderBase holds its expense type as the
 * WOExpenseType enum.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class ExpenseTypes : IResponse<Dictionary<string, string>>
    {
        public Dictionary<string, string> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
