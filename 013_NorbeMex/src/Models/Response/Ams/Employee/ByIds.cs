/*
 * Response wrapper implementing IResponse whose Value is a list of EmployeeBase records, plus
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Employee
{
    public class ByIds : IResponse<List<EmployeeBase>>
    {
        public List<EmployeeBase> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
