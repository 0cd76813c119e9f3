namespace ValbeTra.Models.v1.ExternalSync
{
    /// <summary>The sync record of a time report (external_sync).</summary>
    public class ExternalSyncBase
    {
        public int Id { get; set; }
    }
}
