/*
 * Response wrapper implementing IResponse with a single AssetAlias in Value, plus StatusCode and
 * Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class Aliases : IResponse<AssetAlias>
    {
        public AssetAlias Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
