/*
 * Empty subclass of SalesmanRelativeBase, tagged with the entity name salesman_relative.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SalesmanRelative.RequestModels
{
    [EntityName("salesman_relative")]
    public class SalesmanRelativeGraph : SalesmanRelativeBase
    {
    }
}
