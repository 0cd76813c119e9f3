/*
 * Adds no members to InfoLineBase beyond the EntityName attribute, set to info_line.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.InfoLine;

namespace ValbeTra.Models.v1.InfoLine.RequestModels
{
    [EntityName("info_line")]
    public class InfoLineGraph : InfoLineBase
    {
    }
}
