/*
 * Response wrapper implementing IResponse whose Value is a list of PWModule records, plus
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class Groups : IResponse<List<PWModule>>
    {
        public List<PWModule> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
