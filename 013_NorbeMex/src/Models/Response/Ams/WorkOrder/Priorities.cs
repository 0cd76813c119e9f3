/*
 * Value is a list of CodeDesc items, accompanied by a StatusCode and a Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class Priorities : IResponse<List<CodeDesc>>
    {
        public List<CodeDesc> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
