/*
 * Response wrapper implementing IResponse whose Value is a list of RequestBase records, plus a
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.ServiceRequest
{
    public class ByIds : IResponse<List<RequestBase>>
    {
        public List<RequestBase> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
