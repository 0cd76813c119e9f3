/*
 * Response wrapper implementing IResponse with a bool Value, plus a StatusCode and Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Codes
{
    public class ImportCCTVCodeDescScore : IResponse<bool>
    {
        public bool Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
