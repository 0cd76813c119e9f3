/*
 * Holds WorkOrderId, EntityType and EntityUid strings plus a nullable WorkComplete flag with three
 * states.
 */
namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class UpdateEntity
    {
        public string EntityType { get; set; }
        public string EntityUid { get; set; }
        public bool? WorkComplete { get; set; }
        public string WorkOrderId { get; set; }
    }
}
