/*
 * Response wrapper implementing IResponse whose Value is a list of RequestAttachment records,
 * alongside a StatusCode and a Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Attachments
{
    public class RequestAttachments : IResponse<List<RequestAttachment>>
    {
        public List<RequestAttachment> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
