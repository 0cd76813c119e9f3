/*
 * Response wrapper implementing IResponse with a single InspAttachment in Value, plus StatusCode
 * and Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Attachments
{
    public class InspectionAttachmentById : IResponse<InspAttachment>
    {
        public InspAttachment Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
