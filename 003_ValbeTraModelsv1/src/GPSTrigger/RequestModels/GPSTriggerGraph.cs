using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSTrigger.RequestModels
{
    /// <summary>
    /// Ties the trigger shape to the entity name "gps_trigger".
    /// </summary>
    [EntityName("gps_trigger")]
    public class GPSTriggerGraph : GPSTriggerBase
    {
    }
}
