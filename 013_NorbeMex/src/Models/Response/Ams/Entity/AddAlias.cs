/*
 * Response wrapper implementing IResponse with one AssetAlias in Value, plus StatusCode and
 * Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Entity
{
    public class AddAlias : IResponse<AssetAlias>
    {
        public AssetAlias Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
