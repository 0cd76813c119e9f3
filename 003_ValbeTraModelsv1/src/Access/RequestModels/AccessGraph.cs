/*
 * Adds no members to AccessBase; only tags it with EntityName("access").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Access.RequestModels
{
    [EntityName("access")]
    public class AccessGraph : AccessBase
    {
    }
}
