/*
 * Holds integer DomainIds and a plain IncludeInactiveEmployees flag that defaults to false.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class SubmitTos
    {
        public List<int> DomainIds { get; set; }
        public bool IncludeInactiveEmployees { get; set; }
    }
}
