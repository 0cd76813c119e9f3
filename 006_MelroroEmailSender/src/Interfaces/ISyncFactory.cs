/*
 * Contract for factories that claim a ResourceType and build the sync provider for it.
 */
using JalraTor.EntityFramework;

namespace Melroro.EmailSender.Interfaces
{
    public interface ISyncFactory
    {
        bool AppliesTo(ResourceType type);
        ISyncProvider Create(string dsn, external_sync_config syncConfig);
    }
}
