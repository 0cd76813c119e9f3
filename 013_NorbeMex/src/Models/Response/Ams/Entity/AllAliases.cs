/*
 * Response wrapper implementing IResponse whose Value is a list of AssetAlias records, plus
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class AllAliases : IResponse<List<AssetAlias>>
    {
        public List<AssetAlias> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
