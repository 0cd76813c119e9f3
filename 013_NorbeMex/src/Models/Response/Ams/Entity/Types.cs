/*
 * Response wrapper implementing IResponse whose Value is a list of PWEntity records, plus
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class Types : IResponse<List<PWEntity>>
    {
        public List<PWEntity> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
