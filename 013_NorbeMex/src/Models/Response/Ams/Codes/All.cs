/*
 * Response wrapper implementing IResponse whose Value is a list of CodeDesc records, plus
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Codes
{
    public class All : IResponse<List<CodeDesc>>
    {
        public List<CodeDesc> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
