/*
 * Response wrapper implementing IResponse whose Value is a list of EntityConfiguration records,
 * plus a StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class Configuration : IResponse<List<EntityConfiguration>>
    {
        public List<EntityConfiguration> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
