/*
 * Request body that identifies a single work order by its string id.
 */
namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class ById
    {
        public string WorkOrderId { get; set; }
    }
}
