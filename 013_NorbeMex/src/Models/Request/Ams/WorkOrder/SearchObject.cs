/*
 * Holds one WorkOrderId string with a public getter and setter.
 */
namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class SearchObject
    {
        public string WorkOrderId { get; set; }
    }
}
