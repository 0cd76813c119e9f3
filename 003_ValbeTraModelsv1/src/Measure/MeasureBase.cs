/*
 * Models one measurement as settable properties with no logic. Location is kept as nullable
 * decimal latitude and longitude, and no range is enforced for either.
 */
using ValbeTra.Models.v1.RecordType;
using ValbeTra.Models.v1.Resource;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Measure
{
    public class MeasureBase
    {
        public int Id { get; set; }
        public int? ResourceType { get; set; }
        public int? Resource { get; set; }
        public int? Salesman { get; set; }
        public DateTime? TimeStamp { get; set; }
        public decimal? Latitude { get; set; }
        public decimal? Longitude { get; set; }
        public int? Accuracy { get; set; }
        public int? MeasureType { get; set; }
        /// <summary>
        /// ValueDecimal and Value are stored separately as a nullable decimal and a string, and
        /// nothing here keeps them in step.
        /// </summary>
        public decimal? ValueDecimal { get; set; }
        public string Value { get; set; }
        public string Comment { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? Deleted { get; set; }
    }
}
