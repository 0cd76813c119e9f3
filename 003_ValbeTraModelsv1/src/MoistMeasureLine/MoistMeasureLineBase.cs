/*
 * Models one moisture measure line as settable properties with no logic. Temperature,
 * RelativeHumidity and MoistContent are nullable decimals, while Date and MoistQuota are strings.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace ValbeTra.Models.v1.MoistMeasureLine
{
    public class MoistMeasureLineBase
    {
        public int Id { get; set; }
        public int? MoistMeasure { get; set; }
        public string Date { get; set; }
        public int? Method { get; set; }
        public int? Salesman { get; set; }
        public decimal? Temperature { get; set; }
        public decimal? RelativeHumidity { get; set; }
        /// <summary>
        /// MoistQuota is a string and MoistContent a decimal, and neither is computed from the
        /// other in this class.
        /// </summary>
        public string MoistQuota { get; set; }
        public decimal? MoistContent { get; set; }
        public string Comment { get; set; }
        public int? Deleted { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public string Probe { get; set; }
        public string MoistIndicator { get; set; }
    }
}
