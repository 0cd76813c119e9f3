/*
 * Request attachment; adds RequestId, which LoadServiceRequests uses to find the linked work
 * order.
 */
namespace NorbeMex.Models
{
    public class RequestAttachment : AttachmentBase
    {

        public int RequestId { get; set; }

    }
}
