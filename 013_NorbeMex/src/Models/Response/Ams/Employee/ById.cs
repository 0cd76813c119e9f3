/*
 * Response wrapper implementing IResponse with one EmployeeBase in Value, plus StatusCode and
 * Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Employee
{
    public class ById : IResponse<EmployeeBase>
    {
        public EmployeeBase Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
