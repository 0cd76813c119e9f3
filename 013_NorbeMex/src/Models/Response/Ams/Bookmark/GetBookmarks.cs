/*
 * Response wrapper implementing IResponse whose Value is a list of UserMapExtent records, plus a
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Bookmark
{
    public class GetBookmarks : IResponse<List<UserMapExtent>>
    {
        public List<UserMapExtent> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
