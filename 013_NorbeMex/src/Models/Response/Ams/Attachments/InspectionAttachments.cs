/*
 * Response wrapper implementing IResponse whose Value is a list of InspAttachment records,
 * alongside a StatusCode and a Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Attachments
{
    public class InspectionAttachments : IResponse<List<InspAttachment>>
    {
        public List<InspAttachment> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
