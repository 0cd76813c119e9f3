/*
 * Empty class with no members, fields or logic of its own.
 */
using MelroroEnums.Schedule.v1;
using ValbeTra.Models.Attributes;


namespace ValbeTra.Models.v1.ScheduleHistory
{
    public class ScheduleHistoryBase
    {
    }
}
