/*
 * Tags GPSBase with the entity name "gps" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPS.RequestModels
{
    [EntityName("gps")]
    public class GPSGraph : GPSBase
    {
    }
}
