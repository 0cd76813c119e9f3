using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSSummary.RequestModels
{
    /// <summary>
    /// Ties the trip summary shape to the entity name "gps_summary".
    /// </summary>
    [EntityName("gps_summary")]
    public class GPSSummaryGraph : GPSSummaryBase
    {
    }
}
