/*
 * Adds no members to ParameterBase; only tags it with EntityName("parameter").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Parameter.RequestModels
{
    [EntityName("parameter")]
    public class ParameterGraph : ParameterBase
    {
    }
}
