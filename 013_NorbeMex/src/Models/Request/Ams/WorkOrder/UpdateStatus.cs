/*
 * Holds WorkOrderId and Status strings, optional actual start and finish DateTimes and an optional
 * SupervisorSid; unset members stay null.
 */
using System;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class UpdateStatus
    {
        public string WorkOrderId { get; set; }
        public string Status { get; set; }
        public DateTime? ActualStartDate { get; set; }
        public DateTime? ActualFinishDate { get; set; }
        public int? SupervisorSid { get; set; }
    }
}
