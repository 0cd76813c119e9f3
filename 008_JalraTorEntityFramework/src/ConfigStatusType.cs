namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Values of external_sync_config.int_status that the imports compare with.
    /// </summary>
    public enum ConfigStatusType
    {
        // A config set for a full resync; 2 is the program's externalSyncStatusResync.
        Idle = 2
    }
}
