/*
 * Extends AttachmentBase with an int WOTaskId and a TaskName string.
 */
namespace NorbeMex.Models
{
    public class WOAttachment : AttachmentBase
    {
        public int WOTaskId { get; set; }
        public string TaskName { get; set; }
    }
}
