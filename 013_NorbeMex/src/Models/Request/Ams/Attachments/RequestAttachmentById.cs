/*
 * Holds one integer attachment id selecting a single request attachment.
 */
namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class RequestAttachmentById
    {
        public int AttachmentId { get; set; }
    }
}
