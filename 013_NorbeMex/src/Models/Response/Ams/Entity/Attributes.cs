/*
 * Response wrapper implementing IResponse whose Value is a list of EsriServiceLayerAttribute
 * records, alongside a StatusCode and a Message string.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class Attributes : IResponse<List<EsriServiceLayerAttribute>>
    {
        public List<EsriServiceLayerAttribute> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
