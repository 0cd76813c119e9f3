/*
 * Declares no members; it is MoistMeasureLineBase with the EntityName value moistmeasure_line.
 */
using ValbeTra.Models.Attributes;
using System.ComponentModel.DataAnnotations;

namespace ValbeTra.Models.v1.MoistMeasureLine.RequestModels
{
    [EntityName("moistmeasure_line")]
    public class MoistMeasureLineGraph : MoistMeasureLineBase
    {
    }
}
