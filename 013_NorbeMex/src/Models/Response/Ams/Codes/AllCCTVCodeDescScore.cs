/*
 * Response wrapper implementing IResponse whose Value is a list of CodeDescScore records, plus a
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Codes
{
    public class AllCCTVCodeDescScore : IResponse<List<CodeDescScore>>
    {
        public List<CodeDescScore> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
