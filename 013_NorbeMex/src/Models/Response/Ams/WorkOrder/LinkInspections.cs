/*
 * Value is a list of ints, carried with a StatusCode Status and a Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class LinkInspections : IResponse<List<int>>
    {
        public List<int> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
