/*
 * Response wrapper implementing IResponse whose Value is a list of WOAttachment records, alongside
 * a StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Attachments
{
    public class WorkOrderAttachments : IResponse<List<WOAttachment>>
    {
        public List<WOAttachment> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
