/*
 * Pairs a temperature with a nullable saturation value; it has no Id, and Temperature defaults to
 * 0.
 */
using System.ComponentModel.DataAnnotations;

namespace ValbeTra.Models.v1.MoistMeasureSteamSaturation
{
    public class MoistMeasureSteamSaturationBase
    {
        public decimal Temperature { get; set; }
        public decimal? Saturation { get; set; }
    }
}
