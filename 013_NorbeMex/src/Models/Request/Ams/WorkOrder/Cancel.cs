/*
 * Request body with work order ids, a cancel reason and a nullable DateCancelled that may be left
 * unset.
 */
using System;
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class Cancel
    {
        public string CancelReason { get; set; }
        public DateTime? DateCancelled { get; set; }
        public List<string> WorkOrderIds { get; set; }
    }
}
