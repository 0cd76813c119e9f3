/*
 * Request body carrying comment text and the id of one work order.
 */
namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class AddComments
    {
        public string Comments { get; set; }
        public string WorkOrderId { get; set; }
    }
}
