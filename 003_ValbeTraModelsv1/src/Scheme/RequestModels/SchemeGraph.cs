/*
 * Empty subclass of SchemeBase, tagged with the entity name scheme.
 */
using MelroroEnums.Schedule.v1;
using MelroroEnums.Scheme.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Scheme.RequestModels
{
    [EntityName("scheme")]
    public class SchemeGraph : SchemeBase
    {
    }
}
