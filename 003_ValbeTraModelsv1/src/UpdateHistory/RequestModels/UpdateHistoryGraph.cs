/*
 * Adds no members to UpdateHistoryBase; only tags it with EntityName("updatehistory").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.UpdateHistory.RequestModels
{
    [EntityName("updatehistory")]
    public class UpdateHistoryGraph : UpdateHistoryBase
    {
    }
}
