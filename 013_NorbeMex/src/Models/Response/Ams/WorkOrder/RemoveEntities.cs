/*
 * Value is a plain string here, not entities, with a StatusCode and a Message.
 */
using NorbeMex.Enums;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class RemoveEntities : IResponse<string>
    {
        public string Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
