/*
 * Response wrapper implementing IResponse with a single string Value, plus StatusCode and Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class EntityUidField : IResponse<string>
    {
        public string Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
