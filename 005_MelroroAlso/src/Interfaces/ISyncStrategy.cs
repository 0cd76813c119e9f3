/*
 * Creates the sync job that fits a given resource type.
 */
using Melroro.Also.ImportInvoices;

namespace Melroro.Also.Interfaces {
    public interface ISyncStrategy {
        ISync Create(ResourceType resourceType);
    }
}
