/*
 * Adds no members to ScheduleIntervalBase and only tags it with the entity name schedule_interval.
 */
using MelroroEnums.Schedule.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ScheduleInterval.RequestModels
{
    [EntityName("schedule_interval")]
    public class ScheduleIntervalGraph : ScheduleIntervalBase
    {
    }
}
