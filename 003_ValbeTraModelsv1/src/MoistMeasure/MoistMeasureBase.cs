/*
 * Holds one moisture measure as settable properties with no logic or validation. Depths and height
 * are stored as strings, so no numeric format is enforced, while Material and Surface are int?
 * numbers.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace ValbeTra.Models.v1.MoistMeasure
{
    public class MoistMeasureBase
    {
        public int Id { get; set; }
        public int? Workorder { get; set; }
        public string Place { get; set; }
        public string Point { get; set; }
        public int? Material { get; set; }
        public string MaterialDepth { get; set; }
        public string MeasureDepth { get; set; }
        public string MeasureHeight { get; set; }
        public string Comment { get; set; }
        public int? Deleted { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? Surface { get; set; }
    }
}
