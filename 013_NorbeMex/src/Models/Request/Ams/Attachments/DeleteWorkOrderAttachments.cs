/*
 * Holds the integer ids of work order attachments to delete.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class DeleteWorkOrderAttachments
    {
        public List<int> AttachmentIds { get; set; }
    }
}
