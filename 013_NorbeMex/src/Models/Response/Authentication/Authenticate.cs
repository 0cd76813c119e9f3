/*
 * Value is a single AuthToken, reported together with a StatusCode and a Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Authentication
{
    public class Authenticate : IResponse<AuthToken>
    {
        public AuthToken Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
