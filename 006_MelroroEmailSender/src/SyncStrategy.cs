/*
 * Picks the provider for a resource type. The first factory in array order whose AppliesTo returns
 * true creates the provider, using the stored DSN and config. If no factory applies, Create
 * returns null, and SyncHandler skips it.
 */
using System.Linq;
using JalraTor.EntityFramework;
using Melroro.EmailSender.Interfaces;

namespace Melroro.EmailSender
{
    public class SyncStrategy
    {
        private readonly ISyncFactory[] _syncFactories;
        private readonly string _dsn;
        private readonly external_sync_config _syncConfig;

        public SyncStrategy(string dsn, external_sync_config syncConfig, ISyncFactory[] syncFactories)
        {
            _syncFactories = syncFactories;
            _dsn = dsn;
            _syncConfig = syncConfig;
        }

        public ISyncProvider Create(ResourceType resourceType)
        {
            return _syncFactories.FirstOrDefault(x => x.AppliesTo(resourceType))?.Create(_dsn, _syncConfig);
        }
    }
}
