/*
 * Response wrapper implementing IResponse whose Value is a list of WOTemplateName records, plus a
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.WorkOrderTemplate
{
    public class TemplateNames : IResponse<List<WOTemplateName>>
    {
        public List<WOTemplateName> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
