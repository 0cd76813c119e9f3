/*
 * Response wrapper implementing IResponse whose Value is a list of SearchDefinitionName records,
 * alongside a StatusCode and a Message string.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Search
{
    public class WorkOrderSaved : IResponse<List<SearchDefinitionName>>
    {
        public List<SearchDefinitionName> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
