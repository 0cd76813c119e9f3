/*
 * Holds only a WorkOrderId string; no custom field values appear here.
 */
namespace NorbeMex.Models
{
    public class WOCustField
    {
        public string WorkOrderId { set; get; }
    }
}
