/*
 * Declares no members; it is MatterBase with the EntityName attribute set to matter.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Matter;

namespace ValbeTra.Models.v1.Matter.RequestModels
{
    [EntityName("matter")]
    public class MatterGraph : MatterBase
    {
    }
}
