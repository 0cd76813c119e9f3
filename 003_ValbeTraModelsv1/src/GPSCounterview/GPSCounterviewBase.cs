/*
 * Holds a count for a resource at a time split into year, month, day, hour, minute and second
 * parts.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSCounterview
{
    public class GPSCounterviewBase
    {
        public int? ResourceType { get; set; }
        public int? Resource { get; set; }
        public DateTime? TimeStamp { get; set; }
        public int? Year { get; set; }
        /// <summary>
        /// Year is numeric while Month through Second are strings; the class parses or validates
        /// none of them.
        /// </summary>
        public string Month { get; set; }
        public string Day { get; set; }
        public string Hour { get; set; }
        public string Minute { get; set; }
        public string Second { get; set; }
        /// <summary>
        /// Count is a non-nullable decimal, so it reads 0 when unset, and the type has no Id
        /// member.
        /// </summary>
        public decimal Count { get; set; }
    }
}
