/*
 * Adds no members to WorkOrderTemplatesBase; only tags it with EntityName("workorder_templates").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.WorkOrderTemplates.RequestModels
{
    [EntityName("workorder_templates")]
    public class WorkOrderTemplatesGraph: WorkOrderTemplatesBase
    {
    }

}
