/*
 * Response wrapper implementing IResponse whose Value maps each string key to a list of
 * CategoryCustField entries, alongside a StatusCode and a Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.WorkOrderTemplate
{
    public class CustomFields : IResponse<Dictionary<string, List<CategoryCustField>>>
    {
        public Dictionary<string, List<CategoryCustField>> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
