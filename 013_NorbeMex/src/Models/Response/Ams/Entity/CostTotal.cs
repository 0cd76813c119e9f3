/*
 * Response wrapper implementing IResponse whose Value is a list of EntityCostTotal records, plus a
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class CostTotal : IResponse<List<EntityCostTotal>>
    {
        public List<EntityCostTotal> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
