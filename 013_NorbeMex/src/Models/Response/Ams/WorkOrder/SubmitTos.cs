/*
 * Value is a list of EmployeeNameId items, returned alongside a StatusCode and a Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class SubmitTos : IResponse<List<EmployeeNameId>>
    {
        public List<EmployeeNameId> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
