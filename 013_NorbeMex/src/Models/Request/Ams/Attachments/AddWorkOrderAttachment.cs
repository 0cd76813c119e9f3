/*
 * Holds comments, a file name, a string work order id and an optional integer task id.
 */
namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class AddWorkOrderAttachment
    {
        public string Comments { get; set; }
        public string Filename { get; set; }
        public int? TaskId { get; set; }
        public string WorkOrderId { get; set; }
    }
}
