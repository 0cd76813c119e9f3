/*
 * Holds a nullable IncludeInactive flag for a request that lists all employees.
 */
namespace NorbeMex.Models.Request.Ams.Employee
{
    public class All
    {
        public bool? IncludeInactive { get; set; }
    }
}
