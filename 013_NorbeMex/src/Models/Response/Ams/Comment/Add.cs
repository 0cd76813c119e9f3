/*
 * Response wrapper implementing IResponse with one CommentRecord in Value, plus StatusCode and
 * Message.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Comment
{
    public class Add : IResponse<CommentRecord>
    {
        public CommentRecord Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
