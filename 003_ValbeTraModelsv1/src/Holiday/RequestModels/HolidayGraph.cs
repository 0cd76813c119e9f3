/*
 * Tags HolidayBase with the entity name "holiday" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Holiday.RequestModels
{
    [EntityName("holiday")]
    public class HolidayGraph : HolidayBase
    {
    }
}
