/*
 * Dispatches a sync run. The static Run builds a handler from the config and casts
 * int_resourcetype to a ResourceType. The strategy then asks each registered factory, of which
 * only the invoice importer exists, whether it applies, and runs the first match. An unmatched
 * type does nothing.
 */
using System.Linq;
using Melroro.Also.Interfaces;
using JalraTor.EntityFramework;

namespace Melroro.Also
{
    public class SyncHandler
    {
        public const string SYNC_STSTEM_NAME = "Also";

        private readonly ISyncStrategy _syncStrategy;


        public SyncHandler(string dsn, external_sync_config syncConfig)
        {
            _syncStrategy = new SyncStrategy(
                dsn,
                syncConfig
            );
        }

        public void Run(ResourceType resourceType)
        {
            _syncStrategy.Create(resourceType)?.Run();
        }


        public static void Run(string dsn, external_sync_config syncConfig)
        {
            var syncHandler = new SyncHandler(dsn, syncConfig);
            // int_resourcetype must have a value; a null makes .Value throw
            // InvalidOperationException.
            syncHandler.Run((ResourceType)syncConfig.int_resourcetype.Value);
        }
    }



    public class SyncStrategy : ISyncStrategy
    {
        private readonly ISyncFactory[] _syncFactories;
        private readonly string _dsn;
        private readonly external_sync_config _syncConfig;

        public SyncStrategy(string dsn, external_sync_config syncConfig)
        {
            _syncFactories = new ISyncFactory[] { new ImportInvoices.ImporterFactory() };
            _dsn = dsn;
            _syncConfig = syncConfig;
        }

        public ISync Create(ResourceType resourceType)
        {
            // The first factory that applies wins. If none applies, the result is null and Run
            // skips silently.
            return _syncFactories.FirstOrDefault(x => x.AppliesTo(resourceType))?.Create(_dsn, _syncConfig);
        }
    }
}
