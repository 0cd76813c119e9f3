/*
 * Value maps each string key to a WOCustField list, so one key holds several records; Status and
 * Message accompany it.
 */
using NorbeMex.Enums;
using System.Collections.Generic;
namespace NorbeMex.Models.Response.Ams.WorkOrder
{
    public class CustomFields : IResponse<Dictionary<string, List<WOCustField>>>
    {
        public Dictionary<string, List<WOCustField>> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
