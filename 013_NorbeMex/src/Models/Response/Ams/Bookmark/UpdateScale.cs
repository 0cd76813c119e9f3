/*
 * Response wrapper implementing IResponse with one UserMapScale in Value, plus StatusCode and
 * Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Bookmark
{
    public class UpdateScale : IResponse<UserMapScale>
    {
        public UserMapScale Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
