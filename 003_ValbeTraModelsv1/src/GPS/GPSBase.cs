/*
 * Holds one GPS position record: coordinates, heading and speed as nullable decimals, plus links
 * to resource, salesman and workorder as nullable ints.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPS
{
    public class GPSBase
    {
        /// <summary>
        /// Id is the only non-nullable member, so an unset record reads Id 0 while every other
        /// field reads null.
        /// </summary>
        public int Id { get; set; }
        public int? Resource { get; set; }
        public decimal? Latitude { get; set; }
        public decimal? Longitude { get; set; }
        /// <summary>
        /// TimeStamp and Received are separate nullable times; nothing here relates or orders them.
        /// </summary>
        public DateTime? TimeStamp { get; set; }
        public decimal? Heading { get; set; }
        public decimal? Speed { get; set; }
        public int? ResourceType { get; set; }
        public int? Salesman { get; set; }
        public int? Flags { get; set; }
        public int? Workorder { get; set; }
        public int? Processed { get; set; }
        public DateTime? Received { get; set; }
        public int? Satellites { get; set; }
        public int? GSMsignal { get; set; }
        public int? Voltage { get; set; }
        public decimal? Temperature { get; set; }
        public string Badge { get; set; }
        public int? SpeedLimit { get; set; }
    }
}
