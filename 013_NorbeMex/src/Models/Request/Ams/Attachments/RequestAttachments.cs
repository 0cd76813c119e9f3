/*
 * Holds a list of integer request ids whose attachments are wanted.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class RequestAttachments
    {
        public List<int> RequestIds { get; set; }
    }
}
