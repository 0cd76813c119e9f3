/*
 * Builds a sync job from a connection string and a sync config, and reports which resource types
 * it handles.
 */
using Melroro.Also.ImportInvoices;
using JalraTor.EntityFramework;

namespace Melroro.Also.Interfaces {
    public interface ISyncFactory {
        ISync Create(string dsn, external_sync_config syncConfig);
        bool AppliesTo(ResourceType resourceType);
    }
}
