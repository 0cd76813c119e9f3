/*
 * Response wrapper implementing IResponse whose Value is a list of integers, plus a StatusCode and
 * Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.ServiceRequest
{
    public class Search : IResponse<List<int>>
    {
        public List<int> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
