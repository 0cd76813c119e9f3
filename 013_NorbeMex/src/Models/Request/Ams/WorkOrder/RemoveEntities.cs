/*
 * Holds an EntityType and WorkOrderId with two id lists, EntityUids strings and ObjectIds
 * integers; UpdateXY is a plain bool that defaults to false.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class RemoveEntities
    {
        public string EntityType { get; set; }
        public List<string> EntityUids { get; set; }
        public List<int> ObjectIds { get; set; }
        public bool UpdateXY { get; set; }
        public string WorkOrderId { get; set; }
    }
}
