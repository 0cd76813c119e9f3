using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSSchedule.RequestModels
{
    /// <summary>
    /// Ties the schedule shape to the entity name "gps_schedule".
    /// </summary>
    [EntityName("gps_schedule")]
    public class GPSScheduleGraph : GPSScheduleBase
    {
    }
}
