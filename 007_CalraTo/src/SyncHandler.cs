/*
 * Routes one sync config to the import routine for its resource type. The connection string and
 * config are passed along unchanged.
 */
using System;
using JalraTor.EntityFramework;

namespace CalraTo
{
    public class SyncHandler
    {
        #region Constants

        public const string SYNC_STSTEM_NAME = "Upsales";

        #endregion

        #region Public Methods

        public static void Run(String dsn, external_sync_config syncConfig)
        {

            // int_resourcetype is cast to ResourceType; a value outside these four cases matches
            // nothing, and the call returns without doing any work.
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
                case ResourceType.ProjectAndOrderImport:
                    Import.ProjectAndOrder.Run(dsn, syncConfig);
                    break;
            }
        }
        #endregion
    }
}
