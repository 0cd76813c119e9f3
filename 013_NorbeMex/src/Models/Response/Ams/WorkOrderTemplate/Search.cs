/*
 * Response wrapper implementing IResponse whose Value is a list of strings, plus a StatusCode and
 * Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.WorkOrderTemplate
{
    public class Search : IResponse<List<string>>
    {
        public List<string> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
