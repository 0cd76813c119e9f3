/*
 * Holds a WorkOrderId plus an integer WKID, a WKT string and X, Y doubles, all optional.
 */
namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class Move
    {
        public int? WKID { get; set; }
        public string WKT { get; set; }
        public string WorkOrderId { get; set; }
        public double? X { get; set; }
        public double? Y { get; set; }
    }
}
