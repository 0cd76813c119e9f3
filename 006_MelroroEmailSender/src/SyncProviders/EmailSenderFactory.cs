/*
 * Claims only ResourceType.EmailSender, and each Create call builds a new EmailSender for the
 * given DSN and config row.
 */
using JalraTor.EntityFramework;
using Melroro.EmailSender.Interfaces;

namespace Melroro.EmailSender.SyncProviders
{
    public class EmailSenderFactory : ISyncFactory
    {
        public bool AppliesTo(ResourceType type)
        {
            return type == ResourceType.EmailSender;
        }

        public ISyncProvider Create(string dsn, external_sync_config syncConfig)
        {
            return new EmailSender(dsn, syncConfig);
        }
    }
}
