/*
 * Contract for a sync job, which SyncHandler starts with a single Run call.
 */
namespace Melroro.EmailSender.Interfaces
{
    public interface ISyncProvider
    {
        void Run();
    }
}
