/*
 * Response wrapper listing Models.RequestWorkOrder records with StatusCode and Message; the
 * qualifier is needed because the bare name would mean this class.
 */
using System.Collections.Generic;
using NorbeMex.Enums;

namespace NorbeMex.Models.Response.Ams.ServiceRequest
{
    public class RequestWorkOrder : IResponse<List<Models.RequestWorkOrder>>
    {
        public List<Models.RequestWorkOrder> Value { get; set; }
        public StatusCode Status { get; set; }
        public string Message { get; set; }
    }
}
