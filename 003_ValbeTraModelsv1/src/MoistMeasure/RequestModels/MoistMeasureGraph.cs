/*
 * Adds no members to MoistMeasureBase and only carries the EntityName value moistmeasure.
 */
using ValbeTra.Models.Attributes;
using System.ComponentModel.DataAnnotations;

namespace ValbeTra.Models.v1.MoistMeasure.RequestModels
{
    [EntityName("moistmeasure")]
    public class MoistMeasureGraph : MoistMeasureBase
    {
    }
}
