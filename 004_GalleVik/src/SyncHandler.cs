/*
 * Routes one sync configuration to the import or export job that its resource type selects. Import
 * types call the matching Import class's Run with the connection string and config. The two export
 * types pass a list of object types and ExportHandler, as a delegate, to
 * ExportHandler.CheckForSync. ExportHandler sends a given sync record to the export job for its
 * object type. Resource or object types without a case do nothing.
 */
using JalraTor.EntityFramework.Export;
using MelroroLibrary.MailHandling;
using JalraTor.EntityFramework;
using MelroroLibrary.Logging;
using MelroroLibrary.Enums;

namespace GalleVik
{
    public class SyncHandler
    {
        public const string SYNC_STSTEM_NAME = "Agresso";

        public static void Run(string dsn, external_sync_config syncConfig)
        {
            // int_resourcetype is cast straight to ResourceType, so a number with no matching case
            // runs nothing and raises no error.
            switch ((ResourceType)syncConfig.int_resourcetype)
            {
                case ResourceType.ArticleImport:
                    Import.Article.Run(dsn, syncConfig);
                    break;
                case ResourceType.MelroroArticleImport:
                    Import.MelroroArticle.Run(dsn, syncConfig);
                    break;
                case ResourceType.CustomerImport:
                    Import.Customer.Run(dsn, syncConfig);
                    break;
                case ResourceType.ProjectImport:
                    Import.Project.Run(dsn, syncConfig);
                    break;
                case ResourceType.MelroroProjectImport:
                    Import.MelroroProject.Run(dsn, syncConfig);
                    break;
                case ResourceType.PriceImport:
                    Import.Price.Run(dsn, syncConfig);
                    break;
                case ResourceType.SupplierImport:
                    Import.Supplier.Run(dsn, syncConfig);
                    break;
                case ResourceType.InvoiceImport:
                    Import.Invoice.Run(dsn, syncConfig);
                    break;
                case ResourceType.SyncId:
                    Import.SyncId.Run(dsn, syncConfig);
                    break;
                case ResourceType.Export:
                    // The general export covers time reports and invoices, which ExportHandler
                    // routes to the work-order and invoice exports.
                    var externalSyncObjectTypes = new System.Collections.Generic.List<ExternalSyncObjectType>() { ExternalSyncObjectType.TimeReport, ExternalSyncObjectType.Invoice };
                    JalraTor.EntityFramework.Export.ExportHandler.CheckForSync(dsn, syncConfig, externalSyncObjectTypes, new ExportDeligate(ExportHandler));
                    break;
                case ResourceType.ExportTimereport:
                    // The variable declared in the Export case is in scope across the whole switch
                    // block, so this case assigns it without redeclaring it. Here it gets its own
                    // list holding only ExportTimereport.
                    externalSyncObjectTypes = new System.Collections.Generic.List<ExternalSyncObjectType>() { ExternalSyncObjectType.ExportTimereport };
                    JalraTor.EntityFramework.Export.ExportHandler.CheckForSync(dsn, syncConfig, externalSyncObjectTypes, new ExportDeligate(ExportHandler));
                    break;
            }

        }

        /// <summary>
        /// Matches ExportHandler's signature so it can be passed to CheckForSync.
        /// </summary>
        private delegate void ExportDeligate(string dsn, external_sync_config syncConfig, external_sync externalSync);

        static void ExportHandler(string dsn, external_sync_config syncConfig, external_sync externalSync)
        {
            switch ((ExternalSyncObjectType)externalSync.int_objecttype)
            {
                case ExternalSyncObjectType.Invoice:
                    Export.Invoice.Run(dsn, syncConfig, externalSync);
                    break;

                // TimeReport records are exported by Export.Workorder, while ExportTimereport
                // records use Export.Timereport.
                case ExternalSyncObjectType.TimeReport:
                    {
                        Export.Workorder.Run(dsn, syncConfig, externalSync);
                        break;
                    }

                case ExternalSyncObjectType.ExportTimereport:
                {
                    Export.Timereport.Run(dsn, syncConfig, externalSync);
                    break;
                }
            }
        }
    }
}
