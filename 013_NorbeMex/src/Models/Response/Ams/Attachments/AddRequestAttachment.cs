/*
 * Response wrapper implementing IResponse with one RequestAttachment in Value, plus a StatusCode
 * and Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Attachments
{
    public class AddRequestAttachment : IResponse<RequestAttachment>
    {
        public RequestAttachment Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
