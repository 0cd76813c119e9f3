/*
 * Plugs the invoice import into the sync dispatcher. It claims only the ImportInvoices resource
 * type and builds an Importer for the given connection string and config.
 */
using Melroro.Also.Interfaces;
using JalraTor.EntityFramework;

namespace Melroro.Also.ImportInvoices
{
    public class ImporterFactory : ISyncFactory
    {
        public bool AppliesTo(ResourceType resourceType)
        {
            return resourceType == ResourceType.ImportInvoices;
        }

        public ISync Create(string dsn, external_sync_config syncConfig)
        {
            return new Importer(dsn, syncConfig);
        }
    }
}
