/*
 * Response wrapper implementing IResponse with one UserMapExtent in Value, plus StatusCode and
 * Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Bookmark
{
    public class UpdateBookmark : IResponse<UserMapExtent>
    {
        public UserMapExtent Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
