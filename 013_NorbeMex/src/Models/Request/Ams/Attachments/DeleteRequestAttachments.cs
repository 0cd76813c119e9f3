/*
 * Holds the integer ids of request attachments to delete.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class DeleteRequestAttachments
    {
        public List<int> AttachmentIds { get; set; }
    }
}
