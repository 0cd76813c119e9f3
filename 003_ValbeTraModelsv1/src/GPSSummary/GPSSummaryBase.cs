/*
 * Holds one summary record running from a start to a stop: times, addresses, coordinates,
 * distance, odometer and links to resource, salesman, category and workorder.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSSummary
{
    public class GPSSummaryBase
    {
        public int Id { get; set; }
        public int? ResourceType { get; set; }
        public int? Resource { get; set; }
        /// <summary>
        /// GPSStart and GPSStop are nullable ints beside the Start and Stop times; nothing in the
        /// class ties them together.
        /// </summary>
        public int? GPSStart { get; set; }
        public int? GPSStop { get; set; }
        public DateTime? Start { get; set; }
        public DateTime? Stop { get; set; }
        public string AddressStart { get; set; }
        public string AddressStop { get; set; }
        public decimal? Distance { get; set; }
        public int? Odometer { get; set; }
        public int? Category { get; set; }
        public string Comment { get; set; }
        public decimal? LatitudeStart { get; set; }
        public decimal? LongitudeStart { get; set; }
        public decimal? LatitudeStop { get; set; }
        public decimal? LongitudeStop { get; set; }
        public int? Salesman { get; set; }
        /// <summary>
        /// Duration, Date, StartTime, StopTime and Weekday are strings next to the DateTime Start,
        /// Stop, LocalStart and LocalStop values; this type derives none of them, so whoever fills
        /// it must keep them consistent.
        /// </summary>
        public string Duration { get; set; }
        public decimal? RoundDistance { get; set; }
        public DateTime? LocalStart { get; set; }
        public DateTime? LocalStop { get; set; }
        public int? OdometerAfter { get; set; }
        public string Date { get; set; }
        public int? AvgSpeed { get; set; }
        public string StartTime { get; set; }
        public string StopTime { get; set; }
        public string Weekday { get; set; }
        public int? JoinReference { get; set; }
        public string AddressStartCustom { get; set; }
        public string AddressStopCustom { get; set; }
        public int? Joined { get; set; }
        public int? Workorder { get; set; }
    }
}
