/*
 * Tags FailedQueryBase with the entity name "failed_query" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.FailedQuery.RequestModels
{
    [EntityName("failed_query")]
    public class FailedQueryGraph : FailedQueryBase
    {
    }
}
