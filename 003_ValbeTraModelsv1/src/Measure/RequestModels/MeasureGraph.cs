/*
 * Only tags MeasureBase with the EntityName value measure and adds no members.
 */
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Measure;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Measure.RequestModels
{
    [EntityName("measure")]
    public class MeasureGraph : MeasureBase
    {
    }
}
