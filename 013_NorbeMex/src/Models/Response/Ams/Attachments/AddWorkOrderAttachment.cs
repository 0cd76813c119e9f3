/*
 * Response wrapper implementing IResponse with one WOAttachment in Value, plus StatusCode and
 * Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Attachments
{
    public class AddWorkOrderAttachment : IResponse<WOAttachment>
    {
        public WOAttachment Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
