/*
 * Holds the single integer id of a work order attachment to download.
 */
namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class DownloadWorkOrderAttachment
    {
        public int AttachmentId { get; set; }
    }
}
