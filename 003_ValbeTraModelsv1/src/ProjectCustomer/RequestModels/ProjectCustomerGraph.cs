/*
 * Adds no members to ProjectCustomerBase; only tags it with EntityName("project_customer").
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ProjectCustomer.RequestModels
{
    [EntityName("project_customer")]
    public class ProjectCustomerGraph : ProjectCustomerBase
    {
    }
}
