// The product's enums, with the members the parts use. Values come from the constants in
// 001_TorraNor/src/MelroroCommon.vb and from the values the parts store and compare; where none
// is known, the comment says so and the value was picked to clash with no known one.
namespace MelroroLibrary.Enums
{
    /// <summary>timereport.int_status (MelroroCommon timereportstatus*).</summary>
    public enum TimereportStatus
    {
        Approved = 1, // timereportstatusattesterad
    }

    /// <summary>
    /// workorder.int_status (MelroroCommon workorderStatus*). Parts use two spellings, so both
    /// are here with the same values.
    /// </summary>
    public enum WorkorderStatus
    {
        Ongoing = 0,     // workorderStatusPagaende
        STARTED = 0,
        Completed = 2,   // workorderStatusAvslutad
        COMPLETED = 2,
        Canceled = 5,    // workorderStatusMakulerad
        New = 6,         // workorderStatusNyinkommen
        NEW = 6,
        // No value known for these three: picked above every known status.
        PreStudy = 101,
        Verified = 102,
        Information = 103,
    }

    /// <summary>workorder.int_ordertype. The parts use the type only.</summary>
    public enum WorkorderType
    {
    }

    /// <summary>
    /// external_sync.int_objecttype as the export handlers read it. TimeReport rows are exported
    /// as work orders (004's handler), and 004's SyncId queues those as type 7
    /// (externalSyncObjectTypeWorkorder).
    /// </summary>
    public enum ExternalSyncObjectType
    {
        Invoice = 2,          // externalSyncObjecttypeInvoice (a pre-invoice)
        TimeReport = 7,       // externalSyncObjectTypeWorkorder
        ExportTimereport = 8, // externalSyncObjectTypeTimereport
    }

    /// <summary>external_sync_config.int_status.</summary>
    public enum SyncConfigStatus
    {
        Sending = 2, // externalSyncStatusResync: everything is sent again
    }

    /// <summary>comment.int_type (MelroroCommon commentType*).</summary>
    public enum CommentType
    {
        Workorder = 8,
    }

    /// <summary>article / pre-invoice line int_producttype.</summary>
    public enum ArticleType
    {
        // No value known (MelroroCommon only has articleProducttypeForbrukning = 2): 1 clashes with none.
        TimeMinutes = 1,
    }
}

namespace MelroroLibrary.Enums.External
{
    /// <summary>external_sync.int_objecttype (MelroroCommon externalSyncObjecttype*).</summary>
    public enum ObjectType
    {
        Preinvoice = 2, // externalSyncObjecttypeInvoice: int_writebackid is the pre-invoice id
    }
}

namespace Melroro.Enums.ExternalSync
{
    /// <summary>external_sync_config.int_status (MelroroCommon externalSyncStatus*).</summary>
    public enum Status
    {
        Recreate = 2, // externalSyncStatusResync, set by the program's dispatcher on a resync
    }
}

namespace MelroroEnums
{
    /// <summary>comment.int_type (MelroroCommon commentType*).</summary>
    public enum Comment_Types
    {
        ARBETSORDER = 8, // commentTypeWorkorder
    }

    /// <summary>external_sync.int_objecttype (MelroroCommon externalSyncObjecttype*).</summary>
    public enum Data_Objects
    {
        ARBETSORDER = 7, // externalSyncObjectTypeWorkorder
    }

    /// <summary>external_sync.int_task.</summary>
    public enum Sync_Task
    {
        WRITEBACK = 1, // 004's SyncId stores 1 for a write-back (MelroroCommon externalSyncTaskUpdate)
    }
}

namespace MelroroEnums
{
    public static class Activity
    {
        /// <summary>Work-order states of the trade activity, compared with workorder.int_status.</summary>
        public enum Trade
        {
            // No value known: picked above every known work-order status.
            Arbetsorder = 100,
            Avslutad = 2, // workorderStatusAvslutad
        }
    }
}
