/*
 * Tags GPSUnitBase with the entity name "gpsunit" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSUnit.RequestModels
{
    [EntityName("gpsunit")]
    public class GPSUnitGraph : GPSUnitBase
    {
    }
}
