/*
 * Entry point for a sync run. The static Run builds a SyncStrategy with the email sender factory,
 * casts the config's int_resourcetype (which must hold a value) to a ResourceType, and runs the
 * provider that matches. When no provider matches, nothing happens.
 */
using JalraTor.EntityFramework;
using Melroro.EmailSender.Interfaces;
using Melroro.EmailSender.SyncProviders;

namespace Melroro.EmailSender
{
    public class SyncHandler
    {
        private readonly SyncStrategy _syncStrategy;

        public SyncHandler(SyncStrategy syncStrategy)
        {
            _syncStrategy = syncStrategy;
        }

        public void Run(ResourceType resourceType)
        {
            _syncStrategy.Create(resourceType)?.Run();
        }

        public static void Run(string dsn, external_sync_config syncConfig)
        {
            var handler = new SyncHandler(new SyncStrategy(dsn, syncConfig, new ISyncFactory[]{ new EmailSenderFactory() }));
            handler.Run((ResourceType)syncConfig.int_resourcetype.Value);
        }
    }
}
