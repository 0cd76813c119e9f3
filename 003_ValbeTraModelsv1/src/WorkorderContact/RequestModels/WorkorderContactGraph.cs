/*
 * Adds no members to WorkorderContactBase; only tags it with EntityName("workorder_contact").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.WorkorderContact.RequestModels
{
    [EntityName("workorder_contact")]
    public class WorkorderContactGraph : WorkorderContactBase
    {
    }
}
