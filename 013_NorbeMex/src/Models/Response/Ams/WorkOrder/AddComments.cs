/*
 * Result holder whose Value is a plain string, next to a StatusCode Status and a Message.
 */
using NorbeMex.Enums;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class AddComments : IResponse<string>
    {
        public string Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
