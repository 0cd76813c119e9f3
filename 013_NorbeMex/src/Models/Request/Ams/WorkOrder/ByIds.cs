/*
 * Request body holding a list of work order id strings.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class ByIds
    {
        public List<string> WorkOrderIds { get; set; }
    }
}
