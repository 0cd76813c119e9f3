/*
 * Pairs a string WorkOrderId with an int InspectionId.
 */
namespace NorbeMex.Models
{
    public class WorkOrderInspection
    {
        public string WorkOrderId { get; set; }
        public int InspectionId { get; set; }
    }
}
