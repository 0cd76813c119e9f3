/*
 * Holds one WorkOrderIds list of strings, null until assigned.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class CustomFields
    {
        public List<string> WorkOrderIds { get; set; }
    }
}
