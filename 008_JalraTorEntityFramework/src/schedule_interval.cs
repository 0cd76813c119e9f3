/*
 * Holds the repeat rule of a schedule: start and end times, a stop condition with a count or a
 * count end time, and weekly, monthly-by-day and monthly-by-weekday settings next to
 * int_interval_type. A from and to month-and-day pair adds a date range, and str_startafter is
 * plain text. All values are nullable, so a rule can leave any of these groups empty.
 */
using System;

namespace JalraTor.EntityFramework
{
	public class schedule_interval
	{
		public int id { get; set; }
		public int? int_schedule { get; set; }
		public int? int_sessionid { get; set; }
		public DateTime? time_start { get; set; }
		public DateTime? time_end { get; set; }
		public int? int_stop_condition { get; set; }
		public int? int_count { get; set; }
		public DateTime? time_count_end { get; set; }
		public int? int_days_before { get; set; }
		public int? int_interval_type { get; set; }
		public int? int_weekly_interval { get; set; }
		public int? int_weekly_weekdays { get; set; }
		public int? int_monthly_condition { get; set; }
		public int? int_monthly_day { get; set; }
		public int? int_monthly_day_interval { get; set; }
		public int? int_monthly_weekday { get; set; }
		public int? int_monthly_weekday_rank { get; set; }
		public int? int_monthly_weekday_interval { get; set; }
		public int? int_from_month { get; set; }
		public int? int_from_day { get; set; }
		public int? int_to_month { get; set; }
		public int? int_to_day { get; set; }
		public string str_startafter { get; set; }
	}
}
