/*
 * Minimal employee entry: id, display name and active flag.
 */
namespace NorbeMex.Models
{
    public class EmployeeNameId
    {
        public int EmployeeSid { get; set; }
        public string EmployeeName { get; set; }
        public bool IsActive { get; set; }

    }
}
