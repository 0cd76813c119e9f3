/*
 * Value is a string-to-string dictionary, so each key appears at most once; a StatusCode and
 * Message come with it.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class InstructionsByWorkOrderIds : IResponse<Dictionary<string,string>>
    {
        public Dictionary<string, string> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
