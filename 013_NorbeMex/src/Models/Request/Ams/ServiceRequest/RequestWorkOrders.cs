/*
 * Carries only a RequestIds integer list, with no default instance created.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.ServiceRequest
{
    public class RequestWorkOrders
    {
        public List<int> RequestIds { get; set; }
    }
}
