/*
 * Dispatches a sync run to the import or export workflow based on the resource type stored in the
 * sync configuration, passing the connection string and configuration along unchanged.
 */
using NorbeMex.Enums;
using NorbeMex.Models;
using NorbeMex.Export;
using JalraTor.EntityFramework;
using MelroroLibrary.Extensions;
using MelroroEnums;
using Melroro.Utilities;
using MelroroLibrary.Utilities;
using MelroroLibrary.Exceptions;
using NorbeMex.Models.Request.Ams.WorkOrder;


namespace NorbeMex
{
    public class SyncHandler
    {
        /// <summary>
        /// Name of the external system for this sync.
        /// </summary>
        public const string SYNC_STSTEM_NAME = "Cityworks";

        public static void Run(string dsn, external_sync_config syncConfig)
        {
            // int_resourcetype is cast to ResourceType; values other than WorkOrderImport and
            // WorkOrderExport match no case, so the call returns without doing anything.
            switch ((ResourceType)syncConfig.int_resourcetype)
            {
                case ResourceType.WorkOrderImport:
                    Import.WorkOrder.Run(dsn, syncConfig);

					break;
                case ResourceType.WorkOrderExport:
                    Export.WorkOrder.Run(dsn, syncConfig);
                    break;
            }
        }


    }
}
