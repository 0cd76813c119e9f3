/*
 * Response wrapper implementing IResponse whose Value is a list of DescScore records, plus
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Codes
{
    public class AllDescScore : IResponse<List<DescScore>>
    {
        public List<DescScore> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
