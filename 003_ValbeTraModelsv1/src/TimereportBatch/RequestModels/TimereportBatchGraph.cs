/*
 * Adds no members to TimereportBatchBase and only tags it with the entity name timereport_batch.
 */
using MelroroEnums.Document.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.TimereportBatch.RequestModels
{
    [EntityName("timereport_batch")]
    public class TimereportBatchGraph : TimereportBatchBase
    {
    }
}
