/*
 * Response wrapper implementing IResponse with one InspAttachment in Value, plus a StatusCode and
 * Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Attachments
{
    public class AddInspectionAttachment : IResponse<InspAttachment>
    {
        public InspAttachment Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
