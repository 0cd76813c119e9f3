/*
 * Response wrapper implementing IResponse whose Value is a list of AliasAssets, the same type as
 * this class, plus StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class AliasAssets : IResponse<List<AliasAssets>>
    {
        public List<AliasAssets> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
