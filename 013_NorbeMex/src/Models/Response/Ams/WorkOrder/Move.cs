/*
 * Value is a single GISPoint, reported with a StatusCode and a Message.
 */
using NorbeMex.Enums;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class Move : IResponse<GISPoint>
    {
        public GISPoint Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
