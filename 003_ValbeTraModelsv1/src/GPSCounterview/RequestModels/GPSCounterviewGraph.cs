using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSCounterview.RequestModels
{
    /// <summary>
    /// Ties the counter view shape to the entity name "gps_counterview".
    /// </summary>
    [EntityName("gps_counterview")]
    public class GPSCounterviewGraph : GPSCounterviewBase
    {
    }
}
