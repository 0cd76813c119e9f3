/*
 * Holds the integer ids of inspection attachments to delete.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class DeleteInspectionAttachments
    {
        public List<int> AttachmentIds { get; set; }
    }
}
