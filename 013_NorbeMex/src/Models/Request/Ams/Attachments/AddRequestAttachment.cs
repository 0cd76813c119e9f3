/*
 * Holds comments, a file name and a request id for adding an attachment.
 */
namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class AddRequestAttachment
    {
        public string Comments { get; set; }
        public string Filename { get; set; }
        public int RequestId { get; set; }
    }
}
