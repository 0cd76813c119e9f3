/*
 * Response wrapper implementing IResponse with a single RequestAttachment in Value, plus
 * StatusCode and Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Attachments
{
    public class RequestAttachmentById : IResponse<RequestAttachment>
    {
        public RequestAttachment Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
