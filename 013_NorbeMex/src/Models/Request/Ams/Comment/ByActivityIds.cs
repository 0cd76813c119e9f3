/*
 * Holds several string activity ids that all share a single CommentActivityType value.
 */
using NorbeMex.Enums;
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Comment
{
    public class ByActivityIds
    {
        public List<string> ActivityIds { get; set; }
        public CommentActivityType ActivityType { get; set; }
    }
}
