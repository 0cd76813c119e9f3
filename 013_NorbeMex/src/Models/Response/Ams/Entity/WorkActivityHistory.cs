/*
 * Response wrapper implementing IResponse whose Value is a list of EntityHistory records, plus a
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class WorkActivityHistory : IResponse<List<EntityHistory>>
    {
        public List<EntityHistory> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
