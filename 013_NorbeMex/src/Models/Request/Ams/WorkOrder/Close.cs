/*
 * Request body holding only the list of work order id strings.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class Close
    {
        public List<string> WorkOrderIds { get; set; }
    }
}
