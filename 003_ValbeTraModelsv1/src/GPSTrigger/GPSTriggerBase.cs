/*
 * Holds a trigger tied to a salesman, GPS unit and vehicle, with its condition and action kept as
 * raw XML strings that this type never parses.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSTrigger
{
    public class GPSTriggerBase
    {
        public int Id { get; set; }
        public int? Salesman { get; set; }
        public int? Status { get; set; }
        public int? GpsUnit { get; set; }
        public int? Vehicle { get; set; }
        public string XmlCondition { get; set; }
        public string XmlAction { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
