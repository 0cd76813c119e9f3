/*
 * Pairs an int RequestId with a string WorkOrderId, nothing more.
 */
namespace NorbeMex.Models
{
    public class RequestWorkOrder
    {
        public int RequestId { get; set; }
        public string WorkOrderId { get; set; }
    }
}
