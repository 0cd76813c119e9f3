/*
 * Response wrapper implementing IResponse whose Value is a list of UserMapScale records, plus a
 * StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Bookmark
{
    public class GetScales : IResponse<List<UserMapScale>>
    {
        public List<UserMapScale> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
