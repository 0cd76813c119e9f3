/*
 * Holds a list of integer EmployeeSid values, one for each employee wanted.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Employee
{
    public class ByIds
    {
        public List<int> EmployeeSids { get; set; }
    }
}
