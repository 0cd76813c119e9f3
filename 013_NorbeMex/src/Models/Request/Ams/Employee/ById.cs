/*
 * Holds a single integer EmployeeSid that identifies one employee.
 */
namespace NorbeMex.Models.Request.Ams.Employee
{
    public class ById
    {
        public int EmployeeSid { get; set; }
    }
}
