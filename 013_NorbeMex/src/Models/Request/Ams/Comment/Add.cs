/*
 * Holds comment text for one activity, given by a string id and a CommentActivityType.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Request.Ams.Comment
{
    public class Add
    {
        public string ActivityId { get; set; }
        public CommentActivityType ActivityType { get; set; }
        public string Comments { get; set; }
    }
}
