/*
 * Sends one sync configuration to the workorder import or export routine, chosen by casting its
 * integer resource type to ResourceType, and passes dsn and the config on unchanged.
 */
using JalraTor.EntityFramework;

namespace IxneTor
{
    public class SyncHandler
    {
        public const string SYNC_STSTEM_NAME = "Vallera";

        public static void Run(string dsn, external_sync_config syncConfig)
        {
            switch ((ResourceType)syncConfig.int_resourcetype)
            {
                case ResourceType.WorkorderImport:
                    IxneTor.Import.Workorder.Run(dsn, syncConfig);
                    break;
                case ResourceType.WorkorderExport:
                    IxneTor.Export.Workorder.Run(dsn, syncConfig);
                    break;
                // Other resource types, including values that match no member, are ignored without
                // raising an error.
                default:
                    break;
            }
        }
    }
}
