/*
 * Response wrapper implementing IResponse whose Value maps each string key to a list of
 * CommentRecord entries, alongside a StatusCode and a Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Comment
{
    public class ByActivityIds : IResponse<Dictionary<string, List<CommentRecord>>>
    {
        public Dictionary<string, List<CommentRecord>> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
