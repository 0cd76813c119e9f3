namespace NorbeMex.Models
{
    /// <summary>
    /// A service request record as returned by /Ams/ServiceRequest/ByIds.
    /// </summary>
    public class RequestBase
    {
        public int RequestId { get; set; }
    }
}
