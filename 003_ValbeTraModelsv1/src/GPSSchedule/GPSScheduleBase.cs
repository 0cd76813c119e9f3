/*
 * Holds one schedule entry per salesman, category and weekday, with Start and End kept as unparsed
 * strings.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSSchedule
{
    public class GPSScheduleBase
    {
        public int Id { get; set; }
        public int? Salesman { get; set; }
        public int? Category { get; set; }
        public int? Weekday { get; set; }
        public string Start { get; set; }
        public string End { get; set; }
    }
}
