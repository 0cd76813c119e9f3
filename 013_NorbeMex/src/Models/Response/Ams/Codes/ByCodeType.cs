/*
 * Response wrapper implementing IResponse whose Value maps each string key to its own list of
 * CodeDesc records, plus StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Codes
{
    public class ByCodeType : IResponse<Dictionary<string, List<CodeDesc>>>
    {
        public Dictionary<string, List<CodeDesc>> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
