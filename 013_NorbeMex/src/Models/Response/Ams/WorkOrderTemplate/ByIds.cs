/*
 * Response wrapper implementing IResponse whose Value is a list of WOTemplateBase records, plus a
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.WorkOrderTemplate
{
    public class ByIds : IResponse<List<WOTemplateBase>>
    {
        public List<WOTemplateBase> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
