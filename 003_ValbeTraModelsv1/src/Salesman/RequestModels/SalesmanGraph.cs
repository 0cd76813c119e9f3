/*
 * Graph model reading the salesman entity, adding no properties.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Salesman.RequestModels
{
    [EntityName("salesman")]
    public class SalesmanGraph : SalesmanBase
    {
    }
}
