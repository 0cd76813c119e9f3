/*
 * Response wrapper implementing IResponse whose Value is a list of UserMapScale records, not a
 * single extent, plus StatusCode and Message.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.Bookmark
{
    public class SetInitialExtent : IResponse<List<UserMapScale>>
    {
        public List<UserMapScale> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
