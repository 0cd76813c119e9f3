/*
 * Holds the settings of one schedule interval as auto-properties with no logic. They cover a start
 * and end window, a stop condition with a count or end date, and separate weekly, monthly and
 * from/to month-day field groups.
 */
using MelroroEnums.Schedule.v1;
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ScheduleInterval
{
    public class ScheduleIntervalBase
    {
        public int Id { get; set; }
        public int? Schedule { get; set; }
        public int? SessionId { get; set; }
        public DateTime? Start { get; set; }
        public DateTime? End { get; set; }
        public int? StopCondition { get; set; }
        public int? Count { get; set; }
        public DateTime? CountEnd { get; set; }
        public int? DaysBefore { get; set; }
        public int? IntervalType { get; set; }
        public int? WeeklyInterval { get; set; }
        public int? WeeklyWeekdays { get; set; }
        public int? MonthlyCondition { get; set; }
        public int? MonthlyDay { get; set; }
        public int? MonthlyDayInterval { get; set; }
        public int? MonthlyWeekday { get; set; }
        public int? MonthlyWeekdayRank { get; set; }
        public int? MonthlyWeekdayInterval { get; set; }
        public int? FromMonth { get; set; }
        public int? FromDay { get; set; }
        public int? ToMonth { get; set; }
        public int? ToDay { get; set; }
        /// <summary>
        /// Kept as a string, unlike the DateTime fields above, so no format is enforced here.
        /// </summary>
        public string StartAfter { get; set; }
    }
}
