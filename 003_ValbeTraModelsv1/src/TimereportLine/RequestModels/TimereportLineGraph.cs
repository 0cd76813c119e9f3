/*
 * Adds no members to TimereportLineBase and only tags it with the entity name timereport_line.
 */
using MelroroEnums.Document.v1.TimeReportLines;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.TimereportLine.RequestModels
{
    [EntityName("timereport_line")]
    public class TimereportLineGraph : TimereportLineBase
    {
    }
}
