/*
 * Value is a list of CWDomain objects, accompanied by a StatusCode and a Message.
 */
using NorbeMex.Enums;
using System.Collections.Generic;
namespace NorbeMex.Models.Response.Authentication
{
    public class Domains : IResponse<List<CWDomain>>
    {
        public List<CWDomain> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
