/*
 * Empty subclass of SupervisorBase, tagged with the entity name supervisor.
 */
using MelroroEnums.Supervisor.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Supervisor.RequestModels
{
    [EntityName("supervisor")]
    public class SupervisorGraph : SupervisorBase
    {
    }
}
