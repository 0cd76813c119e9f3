/*
 * Request body naming one work order, an entity type, the entity uid strings to add, and an
 * UpdateXY flag.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class AddEntities
    {
        public string EntityType { get; set; }
        public List<string> EntityUids { get; set; }
        public bool UpdateXY { get; set; }
        public string WorkOrderId { get; set; }
    }
}
